Namespace Global.YGPrintSettings
    ''' <summary>
    ''' 一种打印格式的页面设置(纸张与边距单位为mm)
    ''' </summary>
    Public Class PrintSettings
        ''' <summary>
        ''' Printer name; SheetDocument sets PrinterSettings.PrinterName from it.
        ''' </summary>
        Public Property PrintName As String
        Public Property PName As String
        Public Property PWidth As Integer
        Public Property PHeight As Integer
        Public Property PTop As Integer
        Public Property PBottom As Integer
        Public Property PLeft As Integer
        Public Property PRight As Integer
        Public Property PLeftRight As Integer
        Public Property PIsCut As Boolean
        ''' <summary>
        ''' True selects landscape: SheetDocument copies it to DefaultPageSettings.Landscape.
        ''' </summary>
        Public Property PXY As Boolean
        ''' <summary>
        ''' Copies per print job, passed to PrinterSettings.Copies.
        ''' </summary>
        Public Property Copys As Short
    End Class
End Namespace
