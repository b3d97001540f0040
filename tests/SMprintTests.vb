Imports FenbeVex
Imports ZXing

Public Class SMprintTests

    <Test>
    Public Sub DxNumberWritesAmountsInCapitals()
        ' Amounts round to cents, so 0.004 gives 零元整; an inner zero is kept (壹佰零伍); negatives get
        ' 负; cents drop the 整 (壹仟元叁角捌分); amounts under one yuan start at 角 or 分; 10^13 gives a
        ' message beginning 数字太大.
        Assert.That(SMprint.DxNumber(0.004), [Is].EqualTo("零元整"))
        Assert.That(SMprint.DxNumber(105), [Is].EqualTo("壹佰零伍元整"))
        Assert.That(SMprint.DxNumber(-12.5), [Is].EqualTo("负壹拾贰元伍角整"))
        Assert.That(SMprint.DxNumber(1000.38), [Is].EqualTo("壹仟元叁角捌分"))
        Assert.That(SMprint.DxNumber(100000000), [Is].EqualTo("壹亿元整"))
        Assert.That(SMprint.DxNumber(300000000.5), [Is].EqualTo("叁亿元伍角整"))
        Assert.That(SMprint.DxNumber(100010000), [Is].EqualTo("壹亿零壹万元整"))
        Assert.That(SMprint.DxNumber(0.5), [Is].EqualTo("伍角整"))
        Assert.That(SMprint.DxNumber(0.06), [Is].EqualTo("陆分"))
        Assert.That(SMprint.DxNumber(1005.07), [Is].EqualTo("壹仟零伍元零柒分"))
        Assert.That(SMprint.DxNumber(10000000000000), Does.StartWith("数字太大"))
    End Sub

    <Test>
    Public Sub MyFormatDropsTinyFractions()
        ' A fraction that rounds away gives a bare integer, while 12.5 keeps two decimals; passing
        ' False as the third argument keeps 12.00.
        Assert.That(SMprint.MyFormat(12.004), [Is].EqualTo("12"))
        Assert.That(SMprint.MyFormat(12.5), [Is].EqualTo("12.50"))
        Assert.That(SMprint.MyFormat(12.004, 2, False), [Is].EqualTo("12.00"))
    End Sub

    <Test>
    Public Sub CharAddCrlfBreaksByDisplayWidth()
        ' A separator follows each full run, including a trailing one when the text ends exactly
        ' at a break ("abc|def|"). Chinese characters take more width than Latin ones, so "工程款ab"
        ' breaks after two characters. Empty input stays empty.
        Assert.That(SMprint.CharAddCrlf("abcdef", 3, "|"), [Is].EqualTo("abc|def|"))
        Assert.That(SMprint.CharAddCrlf("工程款ab", 3, "|"), [Is].EqualTo("工程|款a|b"))
        Assert.That(SMprint.CharAddCrlf("钢筋混凝土工程", 4, "|"), [Is].EqualTo("钢筋混|凝土工|程"), "a break once the count reaches the width")
        Assert.That(SMprint.CharAddCrlf("", 3, "|"), [Is].EqualTo(""))
    End Sub

    <Test>
    Public Sub BarcodeReadsBackToItsText()
        Dim img As Image = Nothing
        ' The image comes back through the last argument; ZXing must decode it to the same text
        ' and report CODE_128.
        Dim data = SMprint.GetBarCode(300, 80, CType(28, BarcodeLib.TYPE), "FK.12.34", img)
        Assert.That(data.Length, [Is].GreaterThan(0))
        Dim result = New BarcodeReader().Decode(DirectCast(img, Bitmap))
        Assert.That(result.Text, [Is].EqualTo("FK.12.34"))
        Assert.That(result.BarcodeFormat, [Is].EqualTo(BarcodeFormat.CODE_128))
        Dim bmp = DirectCast(img, Bitmap)
        ' Lists the ARGB values of one pixel row; the bottom row equalling the top row means no
        ' caption is drawn under the bars.
        Dim row = Function(y As Integer) Enumerable.Range(0, bmp.Width).Select(Function(x) bmp.GetPixel(x, y).ToArgb()).ToList()
        Assert.That(row(bmp.Height - 1), [Is].EqualTo(row(0)), "bars alone: the form draws the text itself")
    End Sub
End Class
