Imports YGAppSettingClass

Module WorkInf
    ''' <summary>
    ''' 以工程 wkid 的金额填好工程款支付审批表Dialog10;isShow 时显示它,取消则返回 Nothing
    ''' </summary>
    ''' <param name="dblBenci">本次批款额,不大于0时不填</param>
    ''' <param name="dblYifukuan">累计已付款,不大于0时取工程的付款总额</param>
    Friend Function GetWorkInf(wkid As Integer, dblBenci As Double, dblYifukuan As Double, gApp As YGAppSetting, isShow As Boolean) As 工程款支付审批表Dialog10
        ' 合同金额 takes the first usable amount: 预结算额 if above 0.01, else 合同总额 if above 0.01, else
        ' 立项金额. With 预结算额 at 0 and 合同总额 at 500000, the result is 500000.
        Dim dtWork = New YGData.MyData(gApp).GetSqlDataByQuick("select 已结算, 结算总额, iif(预结算额 > 0.01, 预结算额, iif(合同总额 > 0.01, 合同总额, 立项金额)) as 合同金额," &
            " 完工产值, 应付进度款, 批款金额, 付款总额, 质保金 from work where id = @p0", wkid)
        ' GetSqlDataByQuick gives Nothing on any query error, so a failed query and an unknown
        ' wkid both end here with Nothing.
        If dtWork Is Nothing OrElse dtWork.Rows.Count = 0 Then Return Nothing
        Dim work = dtWork.Rows(0)
        Dim dlg As New 工程款支付审批表Dialog10
        dlg.tbxHeTongZongE.Text = MyFormat(work("合同金额"), 2)
        If CBool(work("已结算")) Then
            dlg.rbtIsJiesuan.Checked = True
            dlg.tbxJieSuanJine.Text = MyFormat(work("结算总额"), 2)
        Else
            dlg.rbtNoJiesuan.Checked = True
        End If
        dlg.tbxWanGongChanzhi.Text = MyFormat(work("完工产值"), 2)
        dlg.tbxLeijiYingfuKuan.Text = MyFormat(work("应付进度款"), 2)
        dlg.tbxLeijiPiKuan.Text = MyFormat(work("批款金额"), 2)
        dlg.tbxLeijiYifukuan.Text = MyFormat(If(dblYifukuan > 0, dblYifukuan, work("付款总额")), 2)
        dlg.tbxZhibaojin.Text = MyFormat(work("质保金"), 2)
        If dblBenci > 0 Then dlg.tbxBenCiPikuan.Text = MyFormat(dblBenci, 2)
        ' With isShow False, the filled dialog is returned without being shown, so a caller can
        ' read its fields without any user input.
        If isShow AndAlso dlg.ShowDialog() <> DialogResult.OK Then Return Nothing
        Return dlg
    End Function
End Module
