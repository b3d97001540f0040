Imports System.Reflection
Imports HarmonyLib

''' <summary>
''' 测试用:记下 Graphics.DrawString 画出的每段文字及其上缘,以便断言打印文档画了什么、画在哪里
''' </summary>
Module Drawn
    Public ReadOnly Texts As New List(Of (Text As String, Top As Single))
    Private patched As Boolean

    Private Sub Record(__args As Object())
        Dim top = __args.Skip(3).Select(Function(a) If(TypeOf a Is RectangleF, DirectCast(a, RectangleF).Y, If(TypeOf a Is PointF, DirectCast(a, PointF).Y, If(TypeOf a Is Single, DirectCast(__args(4), Single), Single.NaN)))).FirstOrDefault()
        Texts.Add((CStr(__args(0)), top))
    End Sub

    Sub Watch()
        If patched Then Return
        Dim harmony As New Harmony("tests.drawn")
        Dim prefix As New HarmonyMethod(GetType(Drawn).GetMethod("Record", BindingFlags.NonPublic Or BindingFlags.Static))
        For Each m In GetType(Graphics).GetMethods().Where(Function(x) x.Name = "DrawString")
            harmony.Patch(m, prefix)
        Next
        patched = True
    End Sub
End Module
