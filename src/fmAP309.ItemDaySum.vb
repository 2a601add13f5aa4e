' Prints a per-item daily sales report for the date range entered on the form. For each usable row
' of the item grid, it walks every day from the start date to the end date. Each day it runs three
' sum queries against ORDERI, split by PriceType, and adds one table row per day, then prints the
' item's totals. Every printed line goes to both the preview control (vsp) and the blank form
' through AddFGLine. Errors are routed to ErrorProc, and the cursor is restored on every exit
' path.
#Region " -  AP  - "
Option Explicit On
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic

Partial Class fmAP309
    Inherits System.Windows.Forms.Form

    Private Sub cmdItemDaySum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdItemDaySum.Click
        On Error GoTo ErrHandler

        Dim rs As FitsRS
        Dim Columns As String
        Dim Headers As String
        Dim cPreStr As String = "" '列印的前置訊息
        Dim Sumqty, SumAmt, Sumqty2, SumAmt2 As Decimal
        Dim dateB, dateE, Printer, ItemName, Data, dateData, d, LastDate
        Dim I As Integer
        Dim frm As frmVSPBlank
        ' If either date text fails to convert, control jumps to ErrHandler and no preview is
        ' shown.
        dateB = bmBase.CVDate(txtDateB.Text)
        dateE = bmBase.CVDate(txtDateE.Text)

        frm = New frmVSPBlank
        frm.ResetPage(10, "")

        ' The saved "CPrinter" setting is used first, and a message is shown if that printer is
        ' not installed. txtPrinter overrides it only when the box is non-empty and that printer
        ' is installed. Otherwise Device keeps the saved name even when it was reported missing.
        Printer = GetSetting("AP7", "KP", "CPrinter", "")
        If Not frm.IsPrinterInstalled(Printer) Then
            cPreStr = _T("帳單印表機未安裝", "") & ":" & Printer
            MsgBox(cPreStr, MsgBoxStyle.Information)
        End If
        If txtPrinter.Text <> "" Then
            If frm.IsPrinterInstalled(txtPrinter.Text) Then
                Printer = txtPrinter.Text
            End If
        End If
        frm.vsp.Device = Printer

        Me.Cursor = Cursors.WaitCursor

        With frm.vsp
            .FontName = "Tahoma"
            .TableSep = "#;"
            ' Narrow paper (PaperWidth under 8000) gets a left margin. Wider paper is laid out in
            ' two columns, which the NewColumn call at the end of each item relies on.
            If .PaperWidth < 8000 Then
                .MarginLeft = 300
            Else
                .Columns = 2
            End If
            .StartDoc()

            Data = _T("單品日統計表", "") & bmBase.FormatFS(dateB, bmBase.gCalendar) & "-" & bmBase.FormatFS(dateE, bmBase.gCalendar)

            frm.fvHeader = Data

            .FontSize = 10
            .LineSpacing = 120
            .SpaceBefore = 70
            Sumqty2 = 0
            SumAmt2 = 0

            ' Row 0 is skipped, so items are read from row 1 onward, taking the name from grid
            ' column 1.
            For I = 1 To fgMenuItem.Rows - 1

                ' Unselected rows are skipped only when chkSelectItemOnly is checked; otherwise
                ' every non-blank row is printed.
                If chkSelectItemOnly.Checked And Not fgMenuItem.IsSelected(I) Then Continue For '若设定列印已选择的栏，并且此栏未选择，则忽略它

                ItemName = fgMenuItem(I, 1) '品項欄位

                If Trim(ItemName) = "" Then Continue For

                .TextAlign = VSPrinter8Lib.TextAlignSettings.taLeftBottom
                .FontBold = True '粗體列印
                Data = _T("期間", "") & ": " & bmBase.FormatFS(dateB, bmBase.gCalendar) & "-" & bmBase.FormatFS(dateE, bmBase.gCalendar)
                .Paragraph = Data
                frm.AddFGLine(Data)
                .CurrentY = .CurrentY + 100
                Data = _T("單品統計", "") & ": " & ItemName
                .Paragraph = Data
                frm.AddFGLine(Data)
                .CurrentY = .CurrentY + 50
                ' The totals are reset for each item, so the summary after the day loop covers
                ' only this item.
                Sumqty2 = 0
                SumAmt2 = 0
                .FontBold = False '合数栏不以粗體列印&加底色

                Headers = _T("日期#數量#總金額;", "")
                ' Each field in the column format pairs an alignment marker with a width. The
                ' fields are separated by '#' and the row ends with ';', matching TableSep and the
                ' Headers and Data strings.
                Columns = "^1500#>700#>1200;"

                .AddTable(Columns, "", Headers, "", Color.Yellow, True)
                frm.AddFGLine(Headers)

                Dim ttlItemQtyT1 As Decimal = 0
                Dim ttlItemQtyT2 As Decimal = 0
                Dim ttlItemQtyT3 As Decimal = 0

                Dim ttlItemAmtT1 As Decimal = 0
                Dim ttlItemAmtT2 As Decimal = 0
                Dim ttlItemAmtT3 As Decimal = 0

                LastDate = "_XX_"
                d = bmBase.CVDate(dateB)
                Dim ttlDay As Decimal = 0
                ' Both ends of the range are included: a range of the 1st to the 3rd gives three
                ' rows, and days with no orders show zero.
                While d <= bmBase.CVDate(dateE)
                    dateData = bmBase.FormatFS(d, bmBase.gCalendar)

                    SumAmt = 0 : Sumqty = 0

                    ttlItemQtyT1 = 0
                    ttlItemQtyT2 = 0
                    ttlItemQtyT3 = 0

                    ttlItemAmtT1 = 0
                    ttlItemAmtT2 = 0
                    ttlItemAmtT3 = 0

                    ' 一般销售
                    vSQL = "Select Sum(i.Qty) as SumQty, Sum(i.Amt) as SumAmt"
                    vSQL = vSQL & " From ORDERI i"
                    vSQL = vSQL & " Where i.ItemName = " & bmBase.QuotStr(ItemName, False)
                    vSQL = vSQL & "   AND OrderDate = " & goFC.QuotDate(dateData)
                    ' The three queries cover PriceType other than '2' and '3', then '2', then
                    ' '3'. The day's quantity and amount are the sum of those three parts.
                    vSQL = vSQL & "   AND PriceType <> '2' "
                    vSQL = vSQL & "   AND PriceType <> '3' "
                    rs = goFC.Execute(vSQL, 0)
                    If Not rs.EOF Then
                        ' Appending "" to the summed field turns a null result (no matching
                        ' orders) into a string before ValFS converts it.
                        ttlItemQtyT1 = ValFS(rs("SumQty") & "")
                        ttlItemAmtT1 = ValFS(rs("SumAmt") & "")

                        Sumqty = Sumqty + ttlItemQtyT1
                        SumAmt = SumAmt + ttlItemAmtT1
                    End If
                    ' 贈送
                    vSQL = "Select Sum(i.Qty) as SumQty, Sum(i.Amt) as SumAmt"
                    vSQL = vSQL & " From ORDERI i"
                    vSQL = vSQL & " Where i.ItemName = " & bmBase.QuotStr(ItemName, False)
                    vSQL = vSQL & "   AND OrderDate = " & goFC.QuotDate(dateData)
                    vSQL = vSQL & "   AND PriceType = '2' "
                    rs = goFC.Execute(vSQL, 0)
                    If Not rs.EOF Then
                        ttlItemQtyT2 = ValFS(rs("SumQty") & "")
                        ttlItemAmtT2 = ValFS(rs("SumAmt") & "")

                        Sumqty = Sumqty + ttlItemQtyT2
                        SumAmt = SumAmt + ttlItemAmtT2
                    End If
                    ' 学生招待
                    vSQL = "Select Sum(i.Qty) as SumQty, Sum(i.Amt) as SumAmt"
                    vSQL = vSQL & " From ORDERI i"
                    vSQL = vSQL & " Where i.ItemName = " & bmBase.QuotStr(ItemName, False)
                    vSQL = vSQL & "   AND OrderDate = " & goFC.QuotDate(dateData)
                    vSQL = vSQL & "   AND PriceType = '3' "
                    rs = goFC.Execute(vSQL, 0)
                    If Not rs.EOF Then
                        ttlItemQtyT3 = ValFS(rs("SumQty") & "")
                        ttlItemAmtT3 = ValFS(rs("SumAmt") & "")

                        Sumqty = Sumqty + ttlItemQtyT3
                        SumAmt = SumAmt + ttlItemAmtT3
                    End If

                    ' The date is printed as MM-dd followed by the weekday in parentheses. The
                    ' quantity is printed raw and the amount in gAmtFmt.
                    Data = bmBase.FormatFS(dateData, "MM-dd") & "(" & bmBase.CWeekDay(dateData) & ")#"
                    Data = Data & Sumqty & "#"
                    Data = Data & bmBase.FormatFS(SumAmt, bmBase.gAmtFmt) & ";"
                    Sumqty2 = Sumqty2 + Sumqty
                    SumAmt2 = SumAmt2 + SumAmt

                    .AddTable(Columns, Headers, Data, "", "", True)
                    frm.AddFGLine(Data)

                    ttlDay = ttlDay + 1

                    ' DateAdd advances one calendar day, and the loop condition re-converts dateE
                    ' on each pass.
                    d = DateAdd(DateInterval.Day, 1, d)
                End While
                .CurrentY = .CurrentY + 100
                .FontBold = True '合数栏粗體列印
                Data = _T("合計總數量", "") & ": " & CStr(Sumqty2)
                .Paragraph = Data
                frm.AddFGLine(Data)
                Data = _T("合計總金額", "") & ": " & bmBase.FormatFS(SumAmt2, bmBase.gAmtFmt)
                .Paragraph = Data
                frm.AddFGLine(Data)

                .FontBold = False

                .Paragraph = ""
                frm.AddFGLine("")
                ' In the two-column layout, each item after the first starts at the top of a new
                ' column.
                If .Columns = 2 Then .NewColumn()

            Next
            .EndDoc()
        End With

        Me.Cursor = Cursors.Default
        ' ShowDialog blocks until the preview is closed. The cursor was already reset just above
        ' it.
        frm.ShowDialog()

ErrExit:
        ' Resume Next keeps the cleanup from re-entering the handler if resetting the cursor
        ' fails.
        On Error Resume Next
        Me.Cursor = Cursors.Default
        Exit Sub
ErrHandler:
        ' The method name is passed to ErrorProc for reporting, and then Resume ErrExit clears the
        ' error and runs the cleanup.
        ErrorProc("cmdItemDaySum_Click")
        Resume ErrExit
    End Sub

End Class
#End Region
