''' <summary>
''' Keeps the print settings, user and app setting objects given to the constructor and passes them
''' to a new 打印自定义工程款支付审批表 form on each DayinZidingyiShenpikuan call. When the list holds at least
''' nine strings, items 0 and 2 through 8 fill matching text boxes and the remaining boxes are set
''' empty. A null or shorter list leaves the boxes untouched. The form is shown either way.
''' </summary>
Public Class YGzidingyishenpikuang
    Dim _p241sx As YGPrintSettings.PrintSettings
    Dim _gUser As YGCoUserClass.YGCoUser
    Dim _gApp As YGAppSettingClass.YGAppSetting

    Public Sub New(p241sx As YGPrintSettings.PrintSettings, gUser As YGCoUserClass.YGCoUser, gApp As YGAppSettingClass.YGAppSetting)
        _gUser = gUser
        _p241sx = p241sx
        _gApp = gApp
    End Sub

    Public Sub DayinZidingyiShenpikuan(s As List(Of String))
        Dim a As New 打印自定义工程款支付审批表(_p241sx, _gUser, _gApp)
        If s IsNot Nothing Then
            If Not s.Count() < 9 Then
                a.tbxPJID.Text = ""
                a.tbxWKID.Text = s(3)
                a.tbxyifang.Text = s(4)
                a.tbxHTcode.Text = s(2)
                a.tbxLianxiren.Text = ""
                a.tbxjiafang.Text = ""
                a.tbxshenpidanCode.Text = s(0)
                a.tbxPikuanCode.Text = ""
                a.tbxdijicifukuang.Text = ""
                a.tbxBenCiPikuan.Text = s(8)
                a.tbxHTJine.Text = s(5)
                a.tbxWanGongChanzhi.Text = ""
                a.tbxLeijiYingfuKuan.Text = s(6)
                a.tbxLeijiYifukuan.Text = s(7)
            End If
        End If
        a.Show()
    End Sub
End Class
