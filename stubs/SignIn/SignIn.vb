' A stand-in for signing in, which is not rebuilt here: it takes the user whose id the program's settings
' name, without a password, and fills the user's companies, rights switch and projects from that user's
' row in userx. With no database it gives the user with its id alone.
Imports System.Data.Common
Imports YGAppSettingClass
Imports YGCoUserClass

Module SignIn
    Function SignInUser(gApp As YGAppSetting, userId As Integer) As YGCoUser
        Dim user As New YGCoUser With {.GUserID = userId}
        Try
            Dim factory = DbProviderFactories.GetFactory(gApp.GProvider)
            Using conn = factory.CreateConnection(), cmd = conn.CreateCommand()
                conn.ConnectionString = gApp.GCon
                conn.Open()
                cmd.CommandText = "select coid, cotext, coids, closeqx, pjidsme, pjidsall from userx where id = @id"
                Dim p = cmd.CreateParameter()
                p.ParameterName = "@id"
                p.Value = userId
                cmd.Parameters.Add(p)
                Using r = cmd.ExecuteReader()
                    If r.Read() Then
                        user.GCoID = r.GetInt32(0)
                        user.GCoText = r.GetString(1)
                        user.GCoIDs = r.GetString(2).Split({","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) CInt(s)).ToList()
                        user.GCoCloseQX = r.GetInt32(3) = 1
                        user.GUserPjidsMe = r.GetString(4)
                        user.GUserPjidsAll = r.GetString(5)
                    End If
                End Using
            End Using
        Catch ex As DbException
            Debug.Print(ex.ToString)
        End Try
        Return user
    End Function
End Module
