' Text helpers: one removes bracketed segments, one evaluates a formula with NCalc, and one reads
' a text file in the encoding its first bytes indicate. ReadFile calls the public GetEncoding,
' which opens the file and passes the stream to the private overload.
Imports System.IO
Imports System.Text

Module Module1

    ''' <summary>
    ''' 删除备注
    ''' </summary>
    ''' <param name="Str"></param>
    ''' <returns></returns>
    Public Function DeleteBeiZhu(Str As String) As String
        If String.IsNullOrEmpty(Str) Then
            Return ""
        End If

        Dim arr = Split(Str, "[")
        Dim arr2 = Split(Str, "]")
        ' With no "[", any "]" means the brackets are unbalanced, so the result is ""; otherwise
        ' the text is returned unchanged.
        If arr.Count < 2 Then
            If arr2.Count > 1 Then
                Return ""
            End If
            Return Str
        End If

        ' A "]" before the first "[" also counts as unbalanced.
        If arr(0).Split("]").Count > 1 Then
            Return ""
        End If
        ' The counts of "[" and "]" must match, so "a[b" splits into 2 and 1 pieces and returns
        ' "".
        If arr.Count <> arr2.Count Then
            Return ""
        End If
        Dim i As Integer
        For i = 1 To arr.Count - 1
            ' Keeps only the text after the first "]" of each piece, so "a[x]b[y]c" becomes "abc".
            ' A piece with no "]", as in "a[[x]]b", is unbalanced too and returns "".
            If Split(arr(i), "]").Count < 2 Then Return ""
            arr(i) = Split(arr(i), "]")(1)
        Next
        Return Join(arr, "")
    End Function


    Public Function GsZhi(Str As String) As String
        Try
            Dim e = New NCalc.Expression(Str)
            ' The Object result is converted to a String, so "1+2" gives "3".
            Return e.Evaluate()
        Catch ex As Exception
            ' Any parse or evaluation error returns this marker text instead of throwing.
            Return "(公式错误)"
        End Try
    End Function


    ''' <summary>
    ''' 获取文本文件的实际编码
    ''' </summary>
    ''' <param name="fileName"></param>
    ''' <returns></returns>
    Public Function ReadFile(ByVal fileName As String) As String
        If File.Exists(fileName) Then
            Return File.ReadAllText(fileName, GetEncoding(fileName))
        End If

        ' A missing file gives an empty string rather than an exception.
        Return String.Empty
    End Function

    Public Function GetEncoding(ByVal fileName As String) As Encoding
        Dim fs = New FileStream(fileName, FileMode.Open, FileAccess.Read)
        Dim rtn = GetEncoding(fs)
        fs.Close()
        Return rtn
    End Function

    Private Function GetEncoding(ByVal fs As FileStream) As Encoding

        Dim binaryReader = New BinaryReader(fs, Encoding.Default)

        ' A file shorter than three bytes yields fewer bytes, which is why each test checks the
        ' length.
        Dim bytes As Byte() = binaryReader.ReadBytes(3)

        binaryReader.Close()

        '//根据文件流的首字节判断Encoding

        If bytes.Length = 3 AndAlso bytes(0) = &HEF AndAlso bytes(1) = &HBB AndAlso bytes(2) = &HBF Then

            ' EF BB BF is the UTF-8 byte order mark.
            Return Encoding.UTF8

        ElseIf bytes.Length > 1 AndAlso bytes(0) = &HFF AndAlso bytes(1) = &HFE Then

            ' FF FE is the UTF-16 little-endian byte order mark.
            Return Encoding.Unicode

        Else

            ' Without a recognised mark, the platform default encoding is used.
            Return Encoding.Default

        End If

    End Function

End Module
