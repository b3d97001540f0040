Namespace Global.YGAppSettingClass
    ''' <summary>
    ''' 程序的设置,由程序启动时从其 app.config 填入
    ''' </summary>
    Public Class YGAppSetting
        ''' <summary>数据库连接字符串</summary>
        Public Property GCon As String
        ''' <summary>GCon 所用的 ADO.NET 提供程序,如 System.Data.SqlClient 或 Npgsql</summary>
        Public Property GProvider As String
        ''' <summary>程序所在文件夹,以分隔符结尾</summary>
        Public Property AppPath As String
        ''' <summary>上传的文件按其MD5存放的文件夹</summary>
        Public Property GFileStore As String
    End Class
End Namespace
