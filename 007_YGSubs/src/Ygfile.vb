Imports System.IO
Imports System.Windows.Forms
Imports YGAppSettingClass
Imports YGCoUserClass

Namespace Global.YGFiles
    ''' <summary>
    ''' 文件上传:文件以其MD5为名存入 gApp.GFileStore 所指的文件夹
    ''' </summary>
    Public Class Ygfile
        Private ReadOnly gApp As YGAppSetting

        ''' <summary>_gUser 为调用者所给,存放文件用不到它</summary>
        Public Sub New(_gApp As YGAppSetting, _gUser As YGCoUser)
            gApp = _gApp
        End Sub

        ''' <summary>复制文件,进度显示于 pgb;失败返回 False</summary>
        Public Function SendFielToServer(path As String, md5 As String, pgb As ProgressBar) As Boolean
            Try
                Directory.CreateDirectory(gApp.GFileStore)
                ' File.Create replaces an earlier file of the same md5 name; the md5 text is used
                ' as given, and the content is not hashed here.
                Using source = File.OpenRead(path), target = File.Create(IO.Path.Combine(gApp.GFileStore, md5))
                    pgb.Minimum = 0
                    ' The bar gets one step per 4096-byte read plus one, and at least 1: a
                    ' 10000-byte file gives 10000 \ 4096 + 1 = 3, matching reads of 4096, 4096 and
                    ' 1808 bytes.
                    pgb.Maximum = CInt(Math.Max(1, source.Length \ 4096 + 1))
                    pgb.Value = 0
                    Dim buffer(4095) As Byte
                    Dim n = source.Read(buffer, 0, buffer.Length)
                    Do While n > 0
                        target.Write(buffer, 0, n)
                        ' Math.Min keeps Value within Maximum if the file yields more reads than
                        ' were counted.
                        pgb.Value = Math.Min(pgb.Maximum, pgb.Value + 1)
                        n = source.Read(buffer, 0, buffer.Length)
                    Loop
                End Using
                Return True
            Catch ex As Exception
                Debug.Print(ex.ToString)
                ' Any I/O failure returns False instead of throwing.
                Return False
            End Try
        End Function
    End Class
End Namespace
