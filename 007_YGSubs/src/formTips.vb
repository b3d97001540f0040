''' <summary>
''' 不打断操作的小提示窗
''' </summary>
Public Class formTips
End Class
