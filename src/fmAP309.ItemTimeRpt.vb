' Builds a printable report of ordered quantities for each selected product, broken down by time
' slot and by day over a date range of at most 31 days. The click handler first lays out the
' fglist columns for the range. For each product selected in fmMenuDisp.fgList, it refills fglist
' with one row per time slot from fg6 plus a totals row, querying OrderI once per slot and day.
' Each filled grid goes to the frmPrint preview both as a VSPrinter table and as plain lines, with
' one product per page.
Imports FitsLib.FitsADODB
Partial Public Class fmAP309
    Inherits System.Windows.Forms.Form

    Private Sub cmdItemTimeRpt_Click(sender As System.Object, e As System.EventArgs) Handles cmdItemTimeRpt.Click
        ' Any error goes to ErrorHandler, which reports it and resumes at NextStep so the preview
        ' form still gets disposed.
        On Error GoTo ErrorHandler
        Dim vMsg As String = "", vQty As Decimal, vSort As Integer
        Dim AvgAll As Decimal, rs As FitsRS
        Dim vStrBody As Object, vStrH As Object
        Dim frm As frmPrint
        Dim DateFr As DateTime = CVDate(txtDateB.Text)
        Dim DateE As DateTime = CVDate(txtDateE.Text), DateB As DateTime, vDateDiff As Integer
        Dim vTotQty As Decimal, vrow As Integer, vCol As Integer, vLine As Integer
        Dim vItemName As Object, vK As Integer
        Dim vSlotName As String

        If DateE < DateFr Then vMsg = _T("結束日期比開始日期大, 請檢查", "") : DisplblMsg(lblMsg, vMsg) : Exit Sub
        vDateDiff = DateDiff("d", DateFr, DateE)
        ' The span counts both end dates: the 1st to the 3rd gives a DateDiff of 2, and so 3 days.
        vDateDiff = vDateDiff + 1
        If vDateDiff > 31 Then vMsg = _T("查詢的天數不得大於31天", "") : DisplblMsg(lblMsg, vMsg) : Exit Sub
        vMsg = _T("統計天數:", "") & CStr(vDateDiff)
        lblMsg.Text = vMsg
        ' The grid has one column per day plus slot name, average and total; for example, 3 days
        ' gives 6 columns, with the average at 4 and the total at 5.
        fglist.Cols = vDateDiff + 3
        fglist.Item(0, 0) = _T("時段別", "")
        fglist.Item(0, fglist.Cols - 2) = _T("平均", "")
        fglist.Item(0, fglist.Cols - 1) = _T("總數", "")
        DateB = DateFr
        vK = 1
        While (DateB <= DateE)
            ' The header shows only the day of month, while ColData keeps the full date that the
            ' queries read back later.
            fglist.Item(0, vK) = DateAndTime.Day(DateB)
            fglist.ColData(vK) = DateB
            vK = vK + 1
            DateB = DateAdd(DateInterval.Day, 1, DateB)
        End While

        frm = New frmPrint : frm.ResetPage(fglist.Cols)
        frm.fvHeader = _T("單品時段分析", "") : frm.fvProgID = App.EXEName : frm.AddFGLine(frm.fvHeader)
        With frm.vsp : .FontName = _T("新細明體", "") : .LineSpacing = 110 : .FontBold = False : .FontSize = 8 : .TableSep = "|;"
            .Orientation = VSPrinter8Lib.OrientationSettings.orLandscape
            ' Builds the table format: the slot column is 900 wide and left aligned, day columns
            ' are 420, average is 600 and total is 750, all right aligned.
            For vSort = 0 To fglist.Cols - 1
                Select Case vSort
                    Case 0
                        vStrBody = "<900|"
                    Case fglist.Cols - 2
                        vStrBody = vStrBody & ">600|"
                    Case fglist.Cols - 1
                        vStrBody = vStrBody & "750>;"
                    Case Else
                        vStrBody = vStrBody & "420>|"
                End Select
            Next
            .TextAlign = VSPrinter8Lib.TextAlignSettings.taRightBottom : .StartDoc()
            ' With nothing selected, the empty document is closed and the preview is skipped.
            If Not fmMenuDisp.SelectItem Then .EndDoc() : GoTo NextStep
            vItemName = ""
            For vrow = 1 To fmMenuDisp.fgList.Rows - 1
                If fmMenuDisp.fgList.IsSelected(vrow) = False Then Continue For
                ' vItemName is empty only before the first product, so every later product starts on a
                ' new page.
                If vItemName <> "" Then .NewPage()
                vItemName = fmMenuDisp.fgList(vrow, 2)
                .Paragraph = _T("品名:", "") & vItemName
                frm.AddFGLine(_T("品名:", "") & vItemName)
                ' Drops the previous product's rows and keeps only the header.
                fglist.Rows = 1
                For vK = 1 To fg6.Rows - 1
                    ' Each fg6 row holds the slot name, its start time and its end time.
                    vSlotName = fg6(vK, 0)
                    Dim vTIME1 As Object = fg6(vK, 1), vTIME2 As Object = fg6(vK, 2)
                    vTotQty = 0 : AvgAll = 0 : fglist.AddItem(vSlotName)
                    For vCol = 1 To fglist.Cols - 3
                        DateB = fglist.ColData(vCol)
                        vSQL = "Select Sum(Qty) as SumQty From OrderI"
                        vSQL = vSQL & " Where OrderDate = " & goFC.QuotDate(DateB)
                        vSQL = vSQL & "   And ItemName = " & QuotStr(vItemName)
                        ' A start that compares greater than its end is a slot crossing midnight,
                        ' so the two bounds are joined with OR instead of AND.
                        If vTIME1 > vTIME2 Then    'e.g. 23:00 -> 0:30
                            ' Adding ":00" and ":59" makes the range include the whole end minute.
                            vSQL = vSQL & " AND ( OrderTime >= " & QuotStr(vTIME1 & ":00")
                            vSQL = vSQL & "  OR OrderTime <= " & QuotStr(vTIME2 & ":59") & ")"
                        Else
                            vSQL = vSQL & "   AND OrderTime >= " & QuotStr(vTIME1 & ":00")
                            vSQL = vSQL & "   AND OrderTime <= " & QuotStr(vTIME2 & ":59")
                        End If

                        rs = goFC.Execute(vSQL) : vQty = 0
                        ' Appending "" turns a null sum from a day with no orders into an empty
                        ' string before ValFS.
                        If Not rs.EOF Then vQty = ValFS(rs("SumQty") & "")
                        vTotQty = vTotQty + vQty
                        ' Zero quantities are left as blank cells.
                        If vQty <> 0 Then fglist.Item(fglist.Rows - 1, vCol) = vQty _
                        Else fglist.Item(fglist.Rows - 1, vCol) = ""
                    Next
                    ' The average divides by every day in the range, including days with no sales;
                    ' for example, 45 over 10 days gives 4.5.
                    AvgAll = FormatFS(vTotQty / vDateDiff, "0.0")

                    fglist.Item(fglist.Rows - 1, fglist.Cols - 2) = AvgAll
                    fglist.Item(fglist.Rows - 1, fglist.Cols - 1) = vTotQty
                Next

                fglist.AddItem(_T("合計", ""))
                For vCol = 1 To fglist.Cols - 3
                    ' Sums rows 1 to Rows-2, which are all the slot rows but not the totals row
                    ' just added.
                    vQty = fglist.Aggregate(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, vCol, fglist.Rows - 2, vCol)
                    If vQty <> 0 Then fglist.Item(fglist.Rows - 1, vCol) = vQty _
                    Else fglist.Item(fglist.Rows - 1, vCol) = ""
                Next
                vTotQty = fglist.Aggregate(C1.Win.C1FlexGrid.AggregateEnum.Sum, 1, fglist.Cols - 1, fglist.Rows - 2, fglist.Cols - 1)
                fglist.Item(fglist.Rows - 1, fglist.Cols - 1) = vTotQty
                ' The totals row's average is recomputed from the grand total rather than by
                ' adding up the slot averages.
                AvgAll = FormatFS(vTotQty / vDateDiff, "0.0")
                fglist.Item(fglist.Rows - 1, fglist.Cols - 2) = AvgAll

                vStrH = ""
                For vSort = 0 To fglist.Cols - 1
                    vStrH = vStrH & fglist.Item(0, vSort)
                    If vSort <> fglist.Cols - 1 Then vStrH = vStrH & "|" Else vStrH = vStrH & ";"
                Next
                ' The header is printed once and is also recorded as a line in frm.
                .AddTable(vStrBody, vStrH, , Color.Yellow) : frm.AddFGLine(vStrH)
                vLine = 1
                For vLine = 1 To fglist.Rows - 1
                    Dim vStrOneLine As Object = ""
                    For vSort = 0 To fglist.Cols - 1
                        vStrOneLine = vStrOneLine & fglist.Item(vLine, vSort)
                        If vSort <> fglist.Cols - 1 Then vStrOneLine = vStrOneLine & "|" Else vStrOneLine = vStrOneLine & ";"
                    Next
                    ' Each row is printed, including the totals row.
                    .AddTable(vStrBody, vStrH, vStrOneLine, Color.Yellow, , True) : frm.AddFGLine(vStrOneLine)
                Next
            Next
            Me.Cursor = Cursors.Default : .EndDoc()
        End With
        frm.ShowDialog()
NextStep:
        ' Errors are ignored here because frm is still Nothing if the failure happened before the
        ' preview form was created.
        On Error Resume Next : frm.Dispose() : Exit Sub
ErrorHandler:
        ErrorProc("cmdItemTimeRpt_Click")
        Resume NextStep : Resume Next
    End Sub

End Class
