Imports System.Reflection
Imports HarmonyLib

''' <summary>
''' 测试用:记下 Graphics.DrawString 画出的每段文字及其位置(画在一点的,宽高为0),以便断言打印文档画了什么、画在哪里
''' </summary>
Module Drawn
    Public ReadOnly Texts As New List(Of (Text As String, Box As RectangleF))
    Private patched As Boolean

    ''' <summary>
    ''' Harmony prefix: __args holds the call's arguments; in the DrawString overloads, the text
    ''' comes first and argument 3 is a RectangleF, a PointF, or x with y after it.
    ''' </summary>
    Private Sub Record(__args As Object())
        Dim at = __args(3)
        Texts.Add((CStr(__args(0)), If(TypeOf at Is RectangleF, DirectCast(at, RectangleF),
            If(TypeOf at Is PointF, New RectangleF(DirectCast(at, PointF), SizeF.Empty), New RectangleF(CSng(at), CSng(__args(4)), 0, 0)))))
    End Sub

    Sub Watch()
        ' Later calls return at once, so the methods are patched only on the first call.
        If patched Then Return
        Dim harmony As New Harmony("tests.drawn")
        Dim prefix As New HarmonyMethod(GetType(Drawn).GetMethod("Record", BindingFlags.NonPublic Or BindingFlags.Static))
        For Each m In GetType(Graphics).GetMethods().Where(Function(x) x.Name = "DrawString")
            harmony.Patch(m, prefix)
        Next
        patched = True
    End Sub
End Module
