Imports System.Data.Common
Imports YGAppSettingClass

Namespace Global.YGData
    ''' <summary>
    ''' 数据库访问:经 gApp.GProvider 所指的 ADO.NET 提供程序连接 gApp.GCon
    ''' </summary>
    Public Class MyData
        ''' <summary>
        ''' The factory is resolved once from the provider name; DbProviderFactories.GetFactory
        ''' throws if that provider is not registered.
        ''' </summary>
        Private ReadOnly gApp As YGAppSetting
        Private ReadOnly factory As DbProviderFactory

        Public Sub New(_gApp As YGAppSetting)
            gApp = _gApp
            factory = DbProviderFactories.GetFactory(gApp.GProvider)
        End Sub

        ''' <summary>
        ''' Each call gets a new, closed connection, which the caller disposes through Using.
        ''' </summary>
        Private Function Connection() As DbConnection
            Dim conn = factory.CreateConnection()
            conn.ConnectionString = gApp.GCon
            Return conn
        End Function

        ''' <summary>执行查询,values 依次为参数 @p0, @p1 …;出错时返回 Nothing</summary>
        Public Function GetSqlDataByQuick(sql As String, ParamArray values() As Object) As DataTable
            Try
                Using conn = Connection(), da = factory.CreateDataAdapter()
                    da.SelectCommand = conn.CreateCommand()
                    da.SelectCommand.CommandText = sql
                    ' values(0) becomes @p0, values(1) becomes @p1, and so on; with no values, the
                    ' query runs without parameters.
                    For i = 0 To values.Length - 1
                        Dim p = da.SelectCommand.CreateParameter()
                        p.ParameterName = "@p" & i
                        p.Value = values(i)
                        da.SelectCommand.Parameters.Add(p)
                    Next
                    Dim dt As New DataTable
                    ' Fill opens the closed connection and closes it again, which is why nothing
                    ' here calls Open.
                    da.Fill(dt)
                    Return dt
                End Using
            Catch ex As Exception
                ' Every failure, from connecting to running the SQL, ends as Nothing, so callers
                ' test for Nothing rather than catching.
                Debug.Print(ex.ToString)
                Return Nothing
            End Try
        End Function

        ''' <summary>同 GetSqlDataByQuick,空值换为空文字或0</summary>
        Public Function GetSqlDataByQickDelNull(sql As String) As DataTable
            Dim dt = GetSqlDataByQuick(sql)
            If dt Is Nothing Then Return Nothing
            ' String columns get "", and primitive and Decimal columns get 0; other types, such as
            ' DateTime, keep DBNull.
            For Each row As DataRow In dt.Rows
                For Each col As DataColumn In dt.Columns
                    If Not IsDBNull(row(col)) Then Continue For
                    If col.DataType Is GetType(String) Then
                        row(col) = ""
                    ElseIf col.DataType.IsPrimitive OrElse col.DataType Is GetType(Decimal) Then
                        row(col) = 0
                    End If
                Next
            Next
            Return dt
        End Function

        ''' <summary>执行一条不返回数据的语句,返回受影响的行数</summary>
        Public Function RunSQL(sql As String) As Integer
            Using conn = Connection(), cmd = conn.CreateCommand()
                cmd.CommandText = sql
                conn.Open()
                Return cmd.ExecuteNonQuery()
            End Using
        End Function

        ''' <summary>
        ''' 把 values 写入表 table 的 fields 列:isNew 时新增一行,否则改 id 那一行
        ''' </summary>
        Public Function DataToSQL(values() As String, fields() As String, table As String, id As Integer, isNew As Boolean) As Boolean
            Try
                Using conn = Connection(), cmd = conn.CreateCommand()
                    conn.Open()
                    ' AddValues runs first because it uses cmd and its CommandText for a schema
                    ' query; the statement text set afterwards replaces that query, while the
                    ' parameters stay.
                    AddValues(cmd, values, fields, table)
                    If isNew Then
                        cmd.CommandText = InsertSql(fields, table)
                    Else
                        cmd.CommandText = "update " & table & " set " & String.Join(", ", fields.Select(Function(f, i) f & " = @p" & i)) & " where id = @id"
                        Dim p = cmd.CreateParameter()
                        p.ParameterName = "@id"
                        p.Value = id
                        cmd.Parameters.Add(p)
                    End If
                    ' The result is True only when some row changed: an id with no row gives
                    ' False, and so does any exception.
                    Return cmd.ExecuteNonQuery() > 0
                End Using
            Catch ex As Exception
                Debug.Print(ex.ToString)
                Return False
            End Try
        End Function

        ''' <summary>新增一行,返回其 id</summary>
        Public Function DataToSQLForID(values() As String, fields() As String, table As String) As Integer
            Using conn = Connection(), cmd = conn.CreateCommand()
                conn.Open()
                AddValues(cmd, values, fields, table)
                ' This needs a database that runs both statements as one batch and knows
                ' SCOPE_IDENTITY(), a SQL Server function; exceptions are not caught here.
                cmd.CommandText = InsertSql(fields, table) & "; select SCOPE_IDENTITY()"
                Return CInt(cmd.ExecuteScalar())
            End Using
        End Function

        Private Shared Function InsertSql(fields() As String, table As String) As String
            ' With fields {a, b} and table t, the result is: insert into t (a, b) values (@p0,
            ' @p1).
            Return "insert into " & table & " (" & String.Join(", ", fields) & ") values (" & String.Join(", ", fields.Select(Function(f, i) "@p" & i)) & ")"
        End Function

        ''' <summary>值按各列在表中的类型作为参数 @p0, @p1 … 加入,空文字为空值</summary>
        Private Shared Sub AddValues(cmd As DbCommand, values() As String, fields() As String, table As String)
            Dim types As New DataTable
            ' The condition 1 = 0 returns no rows but does return the column types, which decide
            ' how each text is converted.
            cmd.CommandText = "select * from " & table & " where 1 = 0"
            ' The reader is closed before the parameters are added, so the caller can execute the
            ' command again.
            Using reader = cmd.ExecuteReader()
                types.Load(reader)
            End Using
            For i = 0 To fields.Length - 1
                Dim p = cmd.CreateParameter()
                p.ParameterName = "@p" & i
                ' A field missing from the table leaves Columns(name) as Nothing, and this line
                ' then fails.
                Dim type = types.Columns(fields(i)).DataType
                ' Nothing, or "" for a non-text column, becomes DBNull; other text goes through
                ' CTypeDynamic, so "12.5" for a Decimal column becomes 12.5, and text that does
                ' not convert throws.
                p.Value = If(values(i) Is Nothing OrElse (values(i) = "" AndAlso type IsNot GetType(String)), DBNull.Value, CTypeDynamic(values(i), type))
                cmd.Parameters.Add(p)
            Next
        End Sub
    End Class
End Namespace
