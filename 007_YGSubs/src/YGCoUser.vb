Namespace Global.YGCoUserClass
    ''' <summary>
    ''' 登录的用户及其公司与权限
    ''' </summary>
    Public Class YGCoUser
        ''' <summary>
        ''' Id the user signed in with; SignInUser sets it before any query and keeps it when no
        ''' userx row is found, so such a user has only this id, company 0 and the defaults below.
        ''' </summary>
        Public Property GUserID As Integer
        ''' <summary>当前公司</summary>
        Public Property GCoID As Integer
        ''' <summary>用户所属的各公司</summary>
        Public Property GCoIDs As New List(Of Integer)
        ''' <summary>当前公司名称</summary>
        Public Property GCoText As String = ""
        ''' <summary>公司关闭了权限检查时为 True</summary>
        Public Property GCoCloseQX As Boolean
        ''' <summary>用户在当前公司可见的项目 id,以逗号分隔</summary>
        Public Property GUserPjidsMe As String = ""
        ''' <summary>用户在各公司可见的项目 id,以逗号分隔</summary>
        Public Property GUserPjidsAll As String = ""
        ''' <summary>金额打印时是否按千位分组</summary>
        Public Shared Property GeShiHua As Boolean = True
    End Class
End Namespace
