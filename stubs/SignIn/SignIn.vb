' A stand-in for signing in, which is not rebuilt here: it takes the user whose id the program's settings
' name, without a password, and fills the user's companies, rights switch and projects from that user's
' row in userx. With no database it gives the user with its id alone.
Imports YGAppSettingClass
Imports YGCoUserClass

Module SignIn
    Function SignInUser(gApp As YGAppSetting, userId As Integer) As YGCoUser
        Dim user As New YGCoUser With {.GUserID = userId}
        Dim dt = New YGData.MyData(gApp).GetSqlDataByQuick("select coid, cotext, coids, closeqx, pjidsme, pjidsall from userx where id = @p0", userId)
        If dt Is Nothing OrElse dt.Rows.Count = 0 Then Return user
        Dim row = dt.Rows(0)
        user.GCoID = row("coid")
        user.GCoText = row("cotext")
        user.GCoIDs = CStr(row("coids")).Split({","c}, StringSplitOptions.RemoveEmptyEntries).Select(Function(s) CInt(s)).ToList()
        user.GCoCloseQX = row("closeqx") = 1
        user.GUserPjidsMe = row("pjidsme")
        user.GUserPjidsAll = row("pjidsall")
        Return user
    End Function
End Module
