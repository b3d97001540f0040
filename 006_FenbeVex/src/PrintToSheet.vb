' Exports table data from a WinForms DataGridView or a DataTable into a spreadsheet application
' reached through late-bound COM, or writes a grid to a tab-separated Unicode text file. Both
' sheet exporters share one layout: row 1 holds the title, row 2 a subtitle, row 3 the column
' headers, data from row 4, and two footer lines straight after the data. Set_Excel applies that
' layout once it knows how many data rows there are. A caller gets an application object from
' GetWPSApp or GetExcelApp and passes it to DouChuByGrid, while the DataTable exporter starts its
' own Excel instance; both turn recalculation off while writing cells and back on afterwards.
Imports System.Windows.Forms

Public Class PrintToSheet

    '-----获取WPS
    Public Function GetWPSApp(Optional ByVal isNewObject As Boolean = False) As Object
        ' With isNewObject False, GetObject attaches to an instance already running under
        ' ET.Application; any failure, including none running, returns Nothing rather than
        ' throwing.
        If isNewObject = False Then
            Try
                Return GetObject(, "ET.Application")
            Catch ex As Exception
                Return Nothing
            End Try
        Else
            Try
                ' CreateObject starts a new instance; the empty server name means the local
                ' machine.
                Return CreateObject("ET.Application", "")
            Catch ex As Exception
                Return Nothing
            End Try
        End If
    End Function
    '-----获取Excel
    Public Function GetExcelApp(Optional ByVal isNewObject As Boolean = False) As Object
        ' Same attach-or-create pattern as GetWPSApp, using the Excel ProgID.
        If isNewObject = False Then
            Try
                Return GetObject(, "excel.application")
            Catch ex As Exception
                Return Nothing
            End Try
        Else
            Try
                Return CreateObject("excel.application", "")
            Catch ex As Exception
                Return Nothing
            End Try
        End If
    End Function
    '================
    '--打印表格
    Sub DouChuByGrid(ByVal grid As DataGridView, ByVal xlApp As Object, _
    Optional ByVal 标题 As String = "", Optional ByVal 左上标题 As String = "", Optional ByVal 左下标题1 As String = "", Optional ByVal 左下标题2 As String = "", Optional ByVal 忽略隐藏列 As Boolean = True, Optional ByVal Align As String = "", Optional ByVal 忽略隐藏行 As Boolean = True, Optional ByVal MaxRows As Integer = 0)

        ' Under On Error Resume Next a failing COM call or cell access is skipped silently, so the
        ' export carries on with whatever was already written.
        On Error Resume Next
        If xlApp Is Nothing Then
            Exit Sub
        End If
        xlApp.Visible = True
        ' -4135 is manual calculation, so the sheet is not recalculated after each cell write; the
        ' setting goes back to automatic (-4105) once the data is in.
        xlApp.Calculation = -4135
        xlApp.CalculateBeforeSave = False

        Dim xlBook = xlApp.Workbooks.add
        Dim xlSheet = xlBook.Worksheets.add

        Dim i As Integer, j As Integer, i2 As Integer, j2 As Integer, iRow As Integer
        ' A MaxRows of zero means every grid row; any other value is used as the row count as
        ' given.
        Dim iRows As Integer = IIf(MaxRows = 0, grid.Rows.Count, MaxRows)
        Dim iCols As Integer = grid.ColumnCount
        Dim iColsName As String = ""
        Dim iColsWidth As String = ""

        ' Header texts and pixel widths are gathered as comma-joined strings in the same column
        ' order the data loops use, so Set_Excel pairs header i with width i.
        If 忽略隐藏列 = True Then
            For i = 0 To iCols - 1
                If grid.Columns(i).Visible = True Then
                    iColsName = iColsName & grid.Columns(i).HeaderText & ","
                    iColsWidth = iColsWidth & grid.Columns(i).Width & ","
                End If
            Next i
        Else
            For i = 0 To iCols - 1
                iColsName = iColsName & grid.Columns(i).HeaderText & ","
                iColsWidth = iColsWidth & grid.Columns(i).Width & ","
            Next i
        End If

        ' Strips the trailing comma so that Split in Set_Excel yields exactly one entry per
        ' column.
        iColsName = Left(iColsName, Len(iColsName) - 1)
        iColsWidth = Left(iColsWidth, Len(iColsWidth) - 1)
        iRow = 1
        ' Set_Excel needs the number of rows that will really be written, so visible rows are
        ' counted first; for example 10 rows with 3 hidden gives 7, putting the footers in rows 11
        ' and 12.
        If 忽略隐藏行 = True Then
            j = 0
            For i2 = 1 To iRows
                If grid.Rows(i2 - 1).Visible = True Then j = j + 1
            Next
            Set_Excel(xlSheet, j, iColsName, iColsWidth)
        Else
            Set_Excel(xlSheet, iRows, iColsName, iColsWidth)
        End If
        ' There are four variants: hidden columns skipped or kept, and hidden rows skipped or
        ' kept. j is the packed output column. When rows are skipped, iRow counts the rows written
        ' so that visible rows pack without gaps; otherwise grid row i2 lands at sheet row i2+3.
        If 忽略隐藏列 = True Then
            For i2 = 1 To iRows
                j = 0
                If 忽略隐藏行 = True Then
                    If grid.Rows(i2 - 1).Visible = True Then
                        For j2 = 0 To iCols - 1
                            If grid.Columns(j2).Visible = True Then
                                ' iRow starts at 1, so the first written row lands on sheet row 4,
                                ' just under the headers in row 3.
                                xlSheet.Cells(iRow + 3, j + 1) = grid.Rows(i2 - 1).Cells(j2).Value.ToString
                                j = j + 1
                            End If
                        Next j2
                        iRow = iRow + 1
                    End If
                Else
                    For j2 = 0 To iCols - 1
                        If grid.Columns(j2).Visible = True Then
                            xlSheet.Cells(i2 + 3, j + 1) = grid.Rows(i2 - 1).Cells(j2).Value.ToString
                            j = j + 1
                        End If

                    Next
                End If
            Next i2
        Else
            For i2 = 1 To iRows
                j = 0
                If 忽略隐藏行 = True Then
                    If grid.Rows(i2 - 1).Visible = True Then
                        For j2 = 0 To iCols - 1
                            xlSheet.Cells(iRow + 3, j + 1) = grid.Rows(i2 - 1).Cells(j2).Value.ToString
                            j = j + 1
                        Next j2
                        iRow = iRow + 1
                    End If
                Else
                    For j2 = 0 To iCols - 1
                        xlSheet.Cells(i2 + 3, j + 1) = grid.Rows(i2 - 1).Cells(j2).Value.ToString
                        j = j + 1
                    Next
                End If
            Next i2
        End If

        ' Align is a comma list, full-width commas accepted, with one code per sheet column: 0
        ' left, 1 centre, 2 right; any other value keeps the centring from Set_Excel. For example
        ' "0,1,2" aligns columns A, B and C. Only as many columns as there are both codes and grid
        ' columns are handled.
        If Align <> "" Then
            Dim arrayAlign() As String = Align.Replace("，", ",").Split(",")
            iCols = Math.Min(iCols, arrayAlign.Count)
            For i = 0 To iCols - 1
                ' The string code is compared with the numeric Case values, so "1" matches Case 1.
                Select Case arrayAlign(i)
                    Case 0
                        'xl左对齐(=-4131) 
                        xlSheet.Columns(i + 1).HorizontalAlignment = -4131
                    Case 1
                        'xl居中(=-4108)
                        xlSheet.Columns(i + 1).HorizontalAlignment = -4108
                    Case 2
                        'xl右对齐(=-4152)
                        xlSheet.Columns(i + 1).HorizontalAlignment = -4152
                End Select
            Next
        End If

        xlApp.Calculation = -4105
        xlApp.CalculateBeforeSave = True
        ' Rows 1 and 2 were merged across all columns by Set_Excel, so each title spans the full
        ' table width.
        xlSheet.Cells(1, 1) = 标题
        xlSheet.Cells(2, 1) = 左上标题
        ' With hidden rows left out, the footer follows the rows written, as Set_Excel sized it.
        If 忽略隐藏行 = True Then iRows = iRow - 1
        ' These are the two rows Set_Excel merged and left-aligned.
        xlSheet.Cells(iRows + 4, 1) = 左下标题1
        xlSheet.Cells(iRows + 5, 1) = 左下标题2

    End Sub

    '--设置表格属性
    Private Sub Set_Excel(ByVal xlSheet As Object, ByVal iRows As Integer, ByVal iColsName As String, ByVal iColsWidth As String)
        On Error Resume Next
        Dim i As Integer
        Dim sArray() As String
        Dim temp_width As Double = 0
        ' The column count comes from the header list, so the width list must have at least as
        ' many entries.
        Dim iCols() As String = Split(iColsName, ",")
        Dim dColumns As Integer = UBound(iCols) + 1
        With xlSheet.PageSetup
            ' The print area runs from the title to the second footer row (iRows+5) across all
            ' columns, and rows 1–3 repeat at the top of every printed page.
            .PrintArea = xlSheet.Range(xlSheet.Cells(1, 1), xlSheet.Cells(iRows + 5, dColumns)).address
            .PrintTitleRows = "$1:$3"
            .CenterHorizontally = True
            .LeftMargin = 40
            .RightMargin = 40
            .TopMargin = 30
            .BottomMargin = 30
            .HeaderMargin = 10
            .FooterMargin = 10
            ' Orientation 2 is landscape; the footer shows page numbers in the centre and fixed
            ' text on the right.
            .Orientation = 2
            .CenterFooter = "&""宋体,加粗""<第&P页/共&N页>"
            .RightFooter = "&7 By<示例ERP系统,support@mail.example>"
        End With

        xlSheet.Range(xlSheet.Cells(1, 1), xlSheet.Cells(1, dColumns)).Merge
        xlSheet.Range(xlSheet.Cells(2, 1), xlSheet.Cells(2, dColumns)).Merge
        xlSheet.Cells(1, 1).Font.Size = 20
        For i = 1 To dColumns
            xlSheet.Cells(3, i) = iCols(i - 1)
        Next i
        '--设置每列宽度
        sArray = Split(iColsWidth, ",")
        ' Widths are scaled so that all columns together span 115 width units; for example, pixel
        ' widths 100 and 300 give 28.75 and 86.25.
        For i = 1 To dColumns
            temp_width = temp_width + sArray(i - 1)
        Next i
        For i = 1 To dColumns
            xlSheet.Columns(i).ColumnWidth = sArray(i - 1) * 115 / temp_width
            ' Every column is centred by default; the callers' alignment codes override this
            ' afterwards.
            xlSheet.Columns(i).HorizontalAlignment = -4108
        Next i
        xlSheet.Cells(2, 2).HorizontalAlignment = -4131
        xlSheet.Rows(1).HorizontalAlignment = -4108
        xlSheet.Rows(3).HorizontalAlignment = -4108
        xlSheet.Rows(1).RowHeight = 26
        xlSheet.Rows(2).RowHeight = 16
        xlSheet.Rows(3).RowHeight = 28
        xlSheet.Rows(3).Font.Size = 11
        xlSheet.Rows(3).WrapText = True
        xlSheet.Rows(3).Font.Bold = True
        ' The data rows and the two footer rows get the body font, height and wrapping.
        xlSheet.Rows("4:" & iRows + 5).Font.Size = 10
        xlSheet.Rows("4:" & iRows + 5).RowHeight = 24
        xlSheet.Rows("4:" & iRows + 5).WrapText = True
        ' Borders run from header row 3 to the last data row, 2+iRows+1 = iRows+3, which leaves
        ' the footers without borders.
        xlSheet.Range(xlSheet.Cells(3, 1), xlSheet.Cells(2 + iRows + 1, dColumns)).Borders.LineStyle = 1
        ' Each footer row is merged across the full width and left-aligned, matching the footer
        ' cells the callers fill.
        xlSheet.Range(xlSheet.Cells(iRows + 4, 1), xlSheet.Cells(iRows + 4, dColumns)).Merge
        xlSheet.Range(xlSheet.Cells(iRows + 5, 1), xlSheet.Cells(iRows + 5, dColumns)).Merge
        xlSheet.Rows(iRows + 4).HorizontalAlignment = -4131
        xlSheet.Rows(iRows + 5).HorizontalAlignment = -4131

    End Sub


    '----绑定到数据到EXCEL并打印
    Sub DouChuByGridByDataTable(ByVal tb As DataTable, Optional ByVal 标题 As String = "", Optional ByVal 左上标题 As String = "", Optional ByVal 左下标题1 As String = "", Optional ByVal 左下标题2 As String = "", Optional ByVal ColsWidths As String = "", Optional ByVal 对齐 As String = "")
        On Error Resume Next
        ' Always starts a new Excel instance instead of reusing a running one; if that fails, the
        ' user is told and nothing is exported.
        Dim xlApp = GetExcelApp(True)
        If xlApp Is Nothing Then
            MsgBox("无法打开表格,请检查您的电脑是否安装Excel/WPS...")
            Exit Sub
        End If
        xlApp.Visible = True
        xlApp.Calculation = -4135
        xlApp.CalculateBeforeSave = False

        Dim xlBook = xlApp.Workbooks.add
        Dim xlSheet = xlBook.Worksheets.add

        Dim i As Integer, j As Integer, i2 As Integer, j2 As Integer
        Dim iRows As Integer = tb.Rows.Count
        Dim iCols As Integer = tb.Columns.Count
        Dim iColsName As String = ""
        Dim iColsWidth As String = ""

        ' Without ColsWidths every column gets the same weight of 100, so Set_Excel splits the 115
        ' units evenly; for example, 5 columns get 23 each.
        If ColsWidths = "" Then
            For i = 0 To iCols - 1
                iColsName = iColsName & tb.Columns(i).ColumnName & ","
                iColsWidth = iColsWidth & "100" & ","
            Next i
            iColsName = Left(iColsName, Len(iColsName) - 1)
            iColsWidth = Left(iColsWidth, Len(iColsWidth) - 1)

            For i2 = 1 To iRows
                j = 0
                For j2 = 0 To iCols - 1
                    ' Values are assigned as the DataTable holds them, without the ToString
                    ' conversion the grid exporter uses.
                    xlSheet.Cells(i2 + 3, j + 1) = tb.Rows(i2 - 1).Item(j2)
                    j = j + 1
                Next j2
            Next i2
            ' Here Set_Excel runs after the data is written. It writes only row 3 and formatting,
            ' so the data cells are unaffected by the order.
            Set_Excel(xlSheet, iRows, iColsName, iColsWidth)
        Else
            For i = 0 To iCols - 1
                iColsName = iColsName & tb.Columns(i).ColumnName & ","
            Next i
            iColsName = Left(iColsName, Len(iColsName) - 1)
            For i2 = 1 To iRows
                j = 0
                For j2 = 0 To iCols - 1
                    xlSheet.Cells(i2 + 3, j + 1) = tb.Rows(i2 - 1).Item(j2)
                    j = j + 1
                Next j2
            Next i2
            ' ColsWidths is a comma list of relative weights, one per column; full-width commas
            ' are converted first.
            Set_Excel(xlSheet, iRows, iColsName, ColsWidths.Replace("，", ","))
        End If

        If 对齐 <> "" Then
            Dim arrayAlign() As String = 对齐.Replace("，", ",").Split(",")
            ' These are the same alignment codes as in DouChuByGrid, applied to the columns in
            ' order.
            For i = 0 To iCols - 1
                Select Case arrayAlign(i)
                    Case 0
                        'xl左对齐(=-4131) 
                        xlSheet.Columns(i + 1).HorizontalAlignment = -4131
                    Case 1
                        'xl居中(=-4108)
                        xlSheet.Columns(i + 1).HorizontalAlignment = -4108
                    Case 2
                        'xl右对齐(=-4152)
                        xlSheet.Columns(i + 1).HorizontalAlignment = -4152
                End Select
            Next
        End If

        xlApp.Calculation = -4105
        xlApp.CalculateBeforeSave = True
        xlSheet.Cells(1, 1) = 标题
        xlSheet.Cells(2, 1) = 左上标题
        ' The footers go directly after the last data row, in the rows Set_Excel merged.
        xlSheet.Cells(iRows + 4, 1) = 左下标题1
        xlSheet.Cells(iRows + 5, 1) = 左下标题2

    End Sub

    '----保存为Text
    Function GridToExcelNoFormat(ByVal grid As DataGridView, ByVal FileName As String, Optional ByVal MaxRows As Integer = 0) As Boolean
        Try
            ' The existing file is deleted first so that OpenOrCreate starts from an empty file
            ' and no old bytes remain past the new content.
            If System.IO.File.Exists(FileName) Then
                System.IO.File.Delete(FileName)
            End If
            Dim iRow, iCol, iMaxRow As Integer
            Dim sRowString As String = ""
            Dim fs As New IO.FileStream(FileName, IO.FileMode.OpenOrCreate, IO.FileAccess.Write)
            ' The file is UTF-16 with tab separators; every line, the header included, ends with a
            ' trailing tab.
            Dim sw As New IO.StreamWriter(fs, System.Text.Encoding.Unicode)
            For iCol = 0 To grid.Columns.Count - 1
                If grid.Columns(iCol).Visible = True Then
                    sRowString += grid.Columns.Item(iCol).HeaderText + vbTab
                End If
            Next
            sw.WriteLine(sRowString)
            sRowString = ""
            ' A MaxRows of zero exports every grid row.
            iMaxRow = IIf(MaxRows = 0, grid.Rows.Count, MaxRows)
            For iRow = 0 To iMaxRow - 1
                ' Column 0 is handled outside the loop below but by the same rules: hidden columns
                ' are skipped, Nothing becomes a single space, and line breaks and tabs become
                ' spaces so a value cannot break the row or column structure.
                If grid.Columns(0).Visible = True Then
                    If grid.Rows(iRow).Cells(0).Value Is Nothing Then
                        sRowString += " " + vbTab
                    Else
                        sRowString += grid.Rows(iRow).Cells(0).Value.ToString().Replace(vbCrLf, " ").Replace(vbTab, " ") + vbTab
                    End If
                End If
                For iCol = 1 To grid.Columns.Count - 1
                    If grid.Columns(iCol).Visible = True Then
                        If grid.Rows(iRow).Cells(iCol).Value Is Nothing Then
                            sRowString += " " + vbTab
                        Else
                            Dim sCellText As String = grid.Rows(iRow).Cells(iCol).Value.ToString
                            If sCellText.IndexOf(vbCrLf) >= 0 Then
                                sCellText = sCellText.Replace(vbCrLf, " ")
                            End If
                            If sCellText.IndexOf(vbTab) >= 0 Then
                                sCellText = sCellText.Replace(vbTab, " ")
                            End If
                            sRowString += sCellText + vbTab
                        End If
                    End If
                Next
                sw.WriteLine(sRowString)
                sRowString = ""
            Next
            ' Closing the writer flushes it; any exception, from the file deletion to the last
            ' write, is caught and reported as False.
            sw.Close()
            fs.Close()
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Class
