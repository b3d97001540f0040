Imports System.Reflection

<Assembly: Apartment(Threading.ApartmentState.STA)>

''' <summary>
''' 测试用:在 action 运行时答复它打开的窗口。消息框被关闭并记下其文字,其他新窗口交给 answer。
''' 嵌套时只由最内层答复;answer 不在 Tick 中运行,它再弹出的窗口也能答复。
''' </summary>
Module Ui
    ''' <summary>
    ''' Count of Answering calls currently running; only the innermost one's timer acts.
    ''' </summary>
    Private depth As Integer

    ''' <summary>
    ''' Runs action while a 50 ms WinForms timer polls the open forms; forms already open beforehand
    ''' are in seen and are left alone. Timer ticks still fire inside the message loop of any modal
    ''' dialog the action shows, which is how those dialogs get answered.
    ''' </summary>
    Function Answering(action As Action, Optional answer As Action(Of Form) = Nothing) As List(Of String)
        Dim texts As New List(Of String)
        Dim failure As Exception = Nothing
        Dim seen = Application.OpenForms.Cast(Of Form).ToList()
        depth += 1
        ' Captures this call's depth, so an outer call's ticks return at once while a nested call
        ' is running.
        Dim level = depth
        Using t As New Timer With {.Interval = 50}
            AddHandler t.Tick,
                Sub()
                    If level <> depth Then Return
                    For Each f In Application.OpenForms.Cast(Of Form).ToList()
                        ' Hidden forms are skipped without being added to seen, so a later tick
                        ' takes them up once they become visible.
                        If seen.Contains(f) OrElse Not f.Visible Then Continue For
                        seen.Add(f)
                        ' Message boxes are recognized by a non-public instance field named
                        ' msgbox_text; its value is recorded and the box is closed.
                        Dim text = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                        If text IsNot Nothing Then
                            texts.Add(text.GetValue(f))
                            f.Close()
                        ElseIf answer IsNot Nothing Then
                            ' An exception from answer is stored and its form is closed, so the
                            ' modal loop ends; after action returns, it is rethrown with the
                            ' original exception as the inner one.
                            f.BeginInvoke(New Action(
                                Sub()
                                    Try
                                        answer(f)
                                    Catch ex As Exception
                                        failure = ex
                                        f.Close()
                                    End Try
                                End Sub))
                        End If
                    Next
                End Sub
            t.Start()
            Try
                action()
            Finally
                ' Decremented in Finally so a throwing action does not leave the outer levels
                ' muted.
                depth -= 1
            End Try
        End Using
        If failure IsNot Nothing Then Throw New Exception(failure.Message, failure)
        Return texts
    End Function

    ''' <summary>经程序的设置连到数据库,载入 SQL Server 的替代函数与表结构(表全部清空)</summary>
    Function FreshDatabase() As YGData.MyData
        ' Connects with the program's own settings and then runs the two scripts from the base
        ' directory in this order.
        Dim data As New YGData.MyData(MeldelixAddProject.ygslgjMain.AppSetting())
        For Each script In {"stubs/SqlServerFunctions/sqlserver.sql", "db/schema.sql"}
            data.RunSQL(File.ReadAllText(AppDomain.CurrentDomain.BaseDirectory & script))
        Next
        Return data
    End Function

    ''' <summary>经程序的 DataToSQLForID 插入一行,返回其 id</summary>
    Function Insert(data As YGData.MyData, table As String, fields As String, ParamArray values() As Object) As Integer
        ' Each value is converted with CStr and the field names are split on commas, so values
        ' must match fields in count and order.
        Return data.DataToSQLForID(values.Select(Function(v) CStr(v)).ToArray(), fields.Split(","c), table)
    End Function

    ''' <summary>程序目录下的页面设置库</summary>
    Function PrintSetXml() As String
        Return AppDomain.CurrentDomain.BaseDirectory & "bin/PrintSet.xml"
    End Function
End Module
