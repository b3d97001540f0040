Imports System.Reflection

<Assembly: Apartment(Threading.ApartmentState.STA)>

''' <summary>
''' 测试用:在 action 运行时答复它打开的窗口。消息框被关闭并记下其文字,其他新窗口交给 answer。
''' </summary>
Module Ui
    Function Answering(action As Action, Optional answer As Action(Of Form) = Nothing) As List(Of String)
        Dim texts As New List(Of String)
        Dim seen = Application.OpenForms.Cast(Of Form).ToList()
        Using t As New Timer With {.Interval = 50}
            AddHandler t.Tick,
                Sub()
                    For Each f In Application.OpenForms.Cast(Of Form).ToList()
                        If seen.Contains(f) OrElse Not f.Visible Then Continue For
                        seen.Add(f)
                        Dim text = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                        If text IsNot Nothing Then
                            texts.Add(text.GetValue(f))
                            f.Close()
                        ElseIf answer IsNot Nothing Then
                            answer(f)
                        End If
                    Next
                End Sub
            t.Start()
            action()
        End Using
        Return texts
    End Function

    ''' <summary>程序目录下的页面设置库</summary>
    Function PrintSetXml() As String
        Return AppDomain.CurrentDomain.BaseDirectory & "bin/PrintSet.xml"
    End Function
End Module
