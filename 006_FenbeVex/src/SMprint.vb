' Printing helpers that convert units, wrap text by display width, pad and format numbers, spell
' amounts in Chinese capital currency words, build barcode images, attach to a spreadsheet
' automation object, and read the approver names a form prints. The functions are independent of
' one another. DxNumber builds its text in stages: a fractional part, then an integer part with
' place units, then passes that squeeze out repeated zeros. 读取审批人 is the only function that reads
' the database, through the passed application settings and user.
Imports BarcodeLib
Imports YGAppSettingClass
Imports YGCoUserClass
Public Module SMprint
 ''' <summary>
 ''' 金额打印时是否按千位分组,取自 YGCoUser.GeShiHua
 ''' </summary>
 Public Geshihua As Boolean = True
 Public Const gLogo = "by: Sample Author Email:author@example.com;QQ:10000000"

 ''' <summary>
 ''' 英寸与MM的换算
 ''' </summary>
 ''' <param name="Inch"></param>
 ''' <param name="isCInch">true:Inch;0:MM</param>
 ''' <returns></returns>
Function CInch(ByVal Inch As Double, Optional ByVal isCInch As Boolean = True) As Double
   If isCInch Then
      CInch = Inch * 254
   Else
      CInch = Inch * 3.93700787
   End If
End Function
 ''' <summary>
 ''' 字符串于指定位置加入AddStr
 ''' </summary>
 ''' <param name="Str"></param>
 ''' <param name="Strlen"></param>
 ''' <param name="AddStr"></param>
 ''' <returns></returns>
Function CharAddCrlf(ByVal Str As String, ByVal Strlen As Integer, ByVal AddStr As String) As String
   Try
      Dim i As Integer
      Dim tmpstr As String
      tmpstr = ""
      Dim NowLen As Integer
      Dim tmpstr1 As String
      NowLen = 1
      ' Wrapping is by display width, not by character count. With Strlen 3 and "abcdef", AddStr
      ' is appended after "c" and again after "f", so a trailing AddStr appears when the width
      ' fills exactly.
      For i = 1 To Len(Str)
         tmpstr1 = Mid(Str, i, 1)
         ' The width check runs before the current character is counted. Code points 19968 to
         ' 40869 add 2 to NowLen and other characters add 1, so wide characters fill a line
         ' sooner.
         If NowLen >= Strlen Then
            '说明已经到末尾了
            tmpstr = tmpstr & tmpstr1 & AddStr
            NowLen = 1
         Else
            tmpstr = tmpstr & tmpstr1
            '长度控制,不然直接用i Mod Strlen就行了
            '$拼音的情况还是要统计进去 因为要做到对齐
            If (AscW(tmpstr1) > -40870 And AscW(tmpstr1) < -19967) Or (AscW(tmpstr1) < 40870 And AscW(tmpstr1) > 19967) Then NowLen = NowLen + 2 Else NowLen = NowLen + 1
         End If
      Next i
      CharAddCrlf = tmpstr
   Catch ex As Exception
      ' Any exception yields an empty string rather than a partial result.
      CharAddCrlf = ""
   End Try
End Function
 ''' <summary>
 ''' 创建一条码图片,并保持到image
 ''' </summary>
 ''' <param name="width"></param>
 ''' <param name="height"></param>
 ''' <param name="codeType"></param>
 ''' <param name="codeString"></param>
 ''' <param name="image"></param>
 ''' <returns>BYTE[] 流返回</returns>
Public Function GetBarCode(width As Integer, height As Integer, codeType As BarcodeLib.TYPE, _
codeString As String, ByRef image As System.Drawing.Image) As Byte()
   ' Encode both sets the ByRef image and prepares the encoded image that GetImageData serialises,
   ' so it must come first.
   Dim b As New Barcode() With _
       {
           .BackColor = System.Drawing.Color.White, _
           .ForeColor = System.Drawing.Color.Black, _
           .Alignment = AlignmentPositions.CENTER, _
           .LabelPosition = LabelPositions.BOTTOMCENTER, _
           .ImageFormat = System.Drawing.Imaging.ImageFormat.Bmp, _
           .LabelFont = New Font("verdana", 10.0F), _
           .Height = height, _
           .Width = width _
       }

   '保持到指定image变量中 image
   image = b.Encode(codeType, codeString)

   '返回流
   Return b.GetImageData(SaveTypes.BMP)


End Function


''获得Excel.Application 单例不new一个 
Function GetExcelApp(Optional ByVal isNewObject As Boolean = False) As Object
   ' GetObject with an empty path attaches to an already running instance, while CreateObject
   ' starts a new one. Each branch tries two ProgIDs in turn and returns Nothing when both fail.
   If Not isNewObject Then
      'kingsoft
      Try
         GetExcelApp = GetObject(, "excel.application")
      Catch ex As Exception
         Debug.Print(ex.ToString)
         Try
            GetExcelApp = GetObject(, "ET.Application")
         Catch ex1 As Exception
            GetExcelApp = Nothing
         End Try
      End Try
   Else
      Try
         GetExcelApp = CreateObject("excel.application")
      Catch ex As Exception
         Debug.Print(ex.ToString)
         Try
            GetExcelApp = CreateObject("ET.Application")
         Catch ex1 As Exception
            GetExcelApp = Nothing
         End Try
      End Try
   End If
End Function
Function MyStringLen(ByVal s As String, _
Optional ByVal strLen As Integer = 10, Optional ByVal chr As Char = "0") As String
   Try
      ' Strings already at or over strLen come back unchanged, never truncated.
      If Len(s) >= strLen Then
         MyStringLen = s
      Else

         ' The fill characters are prepended and the rightmost strLen characters kept, so ("123",
         ' 5) gives "00000123" and then "00123".
         MyStringLen = New String(chr, strLen) + s
         MyStringLen = Microsoft.VisualBasic.Right(MyStringLen, strLen)
      End If
   Catch ex As Exception
      MyStringLen = ""
   End Try
End Function
''' <summary>
''' 凑位去掉小数点
''' </summary>
''' <param name="Nameric"></param>
''' <returns></returns>
Function MyFormat(ByVal Nameric As Double, Optional ByVal i As Int16 = 2, Optional ByVal IntNotPoint As Boolean = True) As String
   Try
      If IntNotPoint Then
         ' Fractions of magnitude 0.009 or less are shown as whole numbers: 12.004 gives "12",
         ' while 12.5 gives "12.50" with the default i of 2.
         If Math.Abs(Nameric Mod 1) > 0.009 Then
            MyFormat = FormatNumber(Nameric, i, TriState.True, TriState.[False], TriState.UseDefault)
         Else
            MyFormat = FormatNumber(Nameric, 0, TriState.True, TriState.[False], TriState.UseDefault)
         End If
      Else
         MyFormat = FormatNumber(Nameric, i, TriState.True, TriState.[False], TriState.UseDefault)
      End If
   Catch ex As Exception
      ' The integer 0 is converted to the string "0".
      MyFormat = 0
   End Try
End Function
 ''' <summary>
 ''' 小写转大写数字
 ''' </summary>
 ''' <param name="number"></param>
 ''' <returns></returns>
Public Function DxNumber(ByVal number As Double) As String
   ' Amounts that round to zero cents return at once, so the later passes never see an empty
   ' integer part.
   If Math.Abs(number) <= 0.005 Then
      Return "零元整"
   End If
   Dim j As String
   Dim strNew As String
   Dim strM As String
   Dim ico As Integer
   Dim Jico As String
   Dim Ico_isZero As Boolean
   If number < -0.005 Then
      strNew = "负"
      number = Math.Abs(number)
   Else
      strNew = ""
   End If
   ' 数字大写
   Dim numberCh(9) As String
   ' 存放 元 拾 佰....
   Dim numberDW(13) As String
   Dim MoneyDW(2) As String

   '初始化数组
   numberCh(0) = "零"
   numberCh(1) = "壹"
   numberCh(2) = "贰"
   numberCh(3) = "叁"
   numberCh(4) = "肆"
   numberCh(5) = "伍"
   numberCh(6) = "陆"
   numberCh(7) = "柒"
   numberCh(8) = "捌"
   numberCh(9) = "玖"


   numberDW(0) = "元"
   numberDW(1) = "拾"
   numberDW(2) = "佰"
   numberDW(3) = "仟"
   numberDW(4) = "万"
   numberDW(5) = "拾"
   numberDW(6) = "佰"
   numberDW(7) = "仟"
   numberDW(8) = "亿"
   numberDW(9) = "拾"
   numberDW(10) = "佰"
   numberDW(11) = "仟"
   numberDW(12) = "万"

   MoneyDW(0) = "元"
   MoneyDW(1) = "角"
   MoneyDW(2) = "分"
   ' 存放金额大写的
   Dim nonumber As String
   Dim Money As String
   Dim end1 As String

   ' 当然数字之后也可以加入"项"如1000项 目我只是希望出入个整数如1000元
   end1 = "整"

   ' 初始化变量
   nonumber = ""
   Money = ""
   ' Rounding to two places bounds the fraction to at most two digits, 角 then 分. The string is
   ' split at ".", and each digit character is converted implicitly to an index into numberCh.
   Dim ss As String = Math.Round(number, 2, MidpointRounding.AwayFromZero).ToString
   ' 判断有几位小数
   Dim xs As Integer = ss.IndexOf(".")
   If xs = -1 Then
      ' 等于-1 则为整数
      Money = MoneyDW(0) & end1
   Else
      ' 说明有小数部分 也就是分角分
      ' 为什么线做小数部分已为 因为我们先加入分如果是 0.38 类似这样的小于1的我们得去掉零只有31分 不然就会出现 零角叁分
      Dim xs1 As String = Strings.Trim(ss.Substring(xs + 1))
      Dim xu As Integer = 1
      For Each c As String In xs1
         Money += numberCh(c) & MoneyDW(xu)
         xu += 1
      Next
      Money = Money.Replace("零分", "整")  '可以不要
      Money = Money.Replace("零角", "零")  '可以不要
      Money = Money.Replace("零零", "")
      Money = Money.Replace("零整", "整")
      ' A lone non-zero 角, as in 0.5 giving "伍角", has length 2 and gains "整".
      If Money.Length = 0 Or Money.Length = 2 Then
         Money += "整"
      End If

   End If
   ' 开始转换小数点前面的数
   ' 等于-1代表是整数
   Dim xs2 As String = Strings.Trim(ss).Substring(0, IIf(xs = -1, ss.Length, xs))
   ' 如果 大于 万亿 则返回提示不能计算
   If xs2.Length > 13 Then
      ' numberDW holds units for 13 places, so a longer integer part cannot be spelled.
      Return "数字太大，本程序无法转换" & ss
   End If
   ' 从小数为开始为其加入  分
   ico = xs2.Length - 1
   ' ico counts down from the highest place, so "1005" first becomes 壹仟零佰零拾伍元.
   For Each c As String In xs2
      nonumber += numberCh(c) & numberDW(ico)
      ico -= 1
   Next
   ' Zeros lose their place unit, so 壹仟零佰零拾伍元 becomes 壹仟零零伍元.
   nonumber = nonumber.Replace("零拾", "零")
   nonumber = nonumber.Replace("零佰", "零")
   nonumber = nonumber.Replace("零仟", "零")
   '当 1000010000000  有问题的 此时是  壹万零壹佰万 为了办删除 零
   '合并整数部分和小数部分
   strM = nonumber & Money
   Ico_isZero = False
   ' 还来一个零 不好解释只美/下面的例子
   ' 数字 11000000.38 如果处理后是这样的
   ' 壹仟壹佰万零零壹拾元 是不是不好意去审判我的算法了 干脆在来个去零
   Jico = ""
   ' Runs of 零 collapse to a single 零 placed before the next non-zero character. For 1005.3 this
   ' gives 壹仟零伍元叁角整.
   For Each c As String In strM

      If c = "零" Then
         Ico_isZero = True
         j = ""
      Else
         If Ico_isZero Then
            j = "零" & c
            Ico_isZero = False
         Else
            j = c
         End If
      End If
      Jico += j
   Next

   ' A zero directly before a group unit is dropped. For 100, 壹佰零元元整 becomes 壹佰元元整 and then 壹佰元整.
   Jico = Jico.Replace("零万", "万")
   Jico = Jico.Replace("零亿", "亿")
   Jico = Jico.Replace("零元", "元")
   Jico = Jico.Replace("元元", "元")
   ' 亿 after a 万 group of zeros keeps no 万; an amount under one yuan starts at its 角 or 分
   strM = Jico.Replace("亿万", "亿").TrimStart("元"c, "零"c)

   ' For 0.05 the text reaches 元零伍分 and trims to 伍分. Negative inputs get the 负 prefix here.
   Return (strNew & strM)
End Function

''' <summary>
''' 某类表单的审批人姓名,按次序;不足 count 个的以空文字补足
''' </summary>
''' <param name="type">表单类型</param>
''' <param name="count">至少返回的个数</param>
Public Function 读取审批人(type As Integer, count As Integer, gApp As YGAppSetting, gUser As YGCoUser) As String()
   Dim names As New List(Of String)
   ' The rows come back in 次序 order for this form type and the user's company, passed as the two
   ' query values.
   Dim dt = New YGData.MyData(gApp).GetSqlDataByQuick("select userx.text from 审批人 left join userx on 审批人.userid = userx.id where 审批人.type = @p0 and 审批人.coid = @p1 order by 审批人.次序", type, gUser.GCoID)
   ' Null names become empty strings, so the slot keeps its position. A Nothing result leaves the
   ' list empty.
   If dt IsNot Nothing Then names.AddRange(dt.Rows.Cast(Of DataRow).Select(Function(r) If(IsDBNull(r(0)), "", CStr(r(0)))))
   ' Padding only adds entries, so more than count approvers are all returned.
   Do While names.Count < count
      names.Add("")
   Loop
   Return names.ToArray()
End Function

End Module
