''' <summary>
''' 上传进度:全部文件与当前文件
''' </summary>
Public Class msgtxt
End Class
