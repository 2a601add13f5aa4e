' Builds three reports from order-line (ORDERI) and menu (MENUITEM) data for the period in
' txtDateB and txtDateE, and shows each one with fFrm.ShowDialog. The category report runs in two
' stages. It first fills the fglist grid with rows, one pass per category row of fgType. It then
' walks that grid to lay out the document, and afterwards saves the same grid as a CSV. The other
' two reports query and print in a single pass. Table rows and totals are also handed to
' fFrm.AddFGLine next to each vsp call. Runtime errors go to bmBase.ErrorProc, and every handler
' ends at an ExitSub label that restores the cursor.
Imports C1.Win.C1FlexGrid.Classic
Imports VSPrinter8Lib

Partial Public Class fmAP309
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works in two phases. The loop over fgType fills fglist with a header row tagged "T", the
    ''' item rows and a subtotal row for each category. The With block then turns those rows into
    ''' the printed document. fglist is cut back to its header row first, so each click starts from
    ''' an empty list. grandTA carries the sum of all category subtotals into the closing line.
    ''' </summary>
    Private Sub cmdPrint_TM88_Click(sender As System.Object, e As System.EventArgs) Handles cmdPrint_TM88.Click
        Dim grandTA As Decimal
        On Error GoTo ErrHand
        On Error GoTo ErrHand
        Dim fFrm As frmVSPBlank
        Dim fRsSum, fRs As FitsRS
        Dim sFmt, S, sMsg, sFile As String
        Dim myPrinter As String
        Dim iQty, sumQty As Integer
        Dim amt As Object
        Dim sItem As String
        Dim FF As Integer
        Dim typeAmt, sumAmt As Decimal
        Dim s1 As Object
        Dim sTypeName, sTypeNo As String
        Dim bPrintBackOrder As Boolean

        ' If the saved printer name is not installed, Device is left unchanged and the form keeps
        ' the device it started with.
        myPrinter = GetSetting("AP7", "KP", "CPrinter", "")
        fFrm = New frmVSPBlank
        If fFrm.IsPrinterInstalled(myPrinter) = False Then
        Else
            fFrm.vsp.Device = myPrinter
        End If

        Dim DateB As String = txtDateB.Text
        Dim DateE As String = txtDateE.Text

        fFrm.ResetPage(10, "")
        fFrm.fvHeader = _T("類別銷售統計表")
        fFrm.fvProgID = App.EXEName & "AT"
        fFrm.vsp.TableSep = "#;"
        fFrm.vsp.FontName = _T("細明體")
        ' Setting the grid's clip separators to TableSep makes a multi-cell Cell text read later
        ' come out as "name#qty#amount", which AddTable can take directly.
        fglist.ClipSeparators = fFrm.vsp.TableSep
        fglist.Rows = 1
        Me.Cursor = Cursors.WaitCursor

        sumAmt = 0
        For FF = 1 To fgType.Rows - 1
            ' When chkPrintSelect is checked, only highlighted category rows are reported; when it
            ' is unchecked, every row from 1 onward is.
            If chkPrintSelect.Checked = True And fgType.IsSelected(FF) = False Then Continue For
            sTypeNo = fgType(FF, 1)
            sTypeName = fgType(FF, 2)
            sItem = _T("類 別") & "#" & sTypeName
            fglist.AddItem(sItem)
            fglist.Cell(CellPropertySettings.flexcpAlignment, fglist.Rows - 1, 0) = AlignmentSettings.flexAlignCenterCenter
            fglist.Cell(CellPropertySettings.flexcpAlignment, fglist.Rows - 1, 1) = AlignmentSettings.flexAlignCenterCenter
            ' The print loop uses this "T" tag to tell a category header row from item and
            ' subtotal rows.
            fglist.RowData(fglist.Rows - 1) = "T"
            sumQty = 0 : typeAmt = 0
            ' When the box is unchecked, a second pass also lists items sold in the period that
            ' have no matching menu row in this category.
            If chkNoCancelItem.Checked Then
                bPrintBackOrder = False
            Else
                bPrintBackOrder = True
            End If

            '計算產品數與金額
            vSQL = "Select  i.ItemName "
            ' Menu rows whose Remark is '*NP' are left out, so they never get an item line even if
            ' they were sold.
            vSQL = vSQL & " From MENUITEM i "
            vSQL = vSQL & " Where i.TypeNo = " & bmBase.ValFS(sTypeNo)
            vSQL = vSQL & "   And i.Remark <> '*NP' " '2010/04/28 加入非產品項目不列印
            vSQL = vSQL & " Order BY ItemNo "

            '2011/09/16 bPrintBackOrder == False 表示不要列印缺貨或取消品項
            '2011/08/11 增加同時列出上架品項未曾販售過的商品

            fRs = FitsDB.goFC.Execute(vSQL)
' Both passes use this loop. fRs holds either the menu items of the category or, on the second
' pass, the unmatched sold item names. Each name is then summed on its own in ORDERI for this
' category and date range.
ItemAmtQty:
            Do While Not fRs.EOF
                vSQL = "Select Sum(i.Qty) as SumQty, Sum(i.Amt) as SumAmt"
                vSQL = vSQL & " From ORDERI i"
                vSQL = vSQL & " Where i.ItemName = " & QuotStr(fRs("ItemName") & "") '2014-06-24修改      MENUITEM.ITEMNO 轉換成品名
                vSQL = vSQL & "   AND i.TypeNo = " & bmBase.ValFS(sTypeNo)
                vSQL = vSQL & "   AND OrderDate >= " & FitsDB.goFC.QuotDate(DateB)
                vSQL = vSQL & "   AND OrderDate <= " & FitsDB.goFC.QuotDate(DateE)
                fRsSum = FitsDB.goFC.Execute(vSQL)
                sItem = ""
                ' The query aggregates without grouping, so an item with no orders in the period
                ' still returns a row here.
                amt = bmBase.ValFS(fRsSum("SumAmt") & "")
                iQty = CInt(bmBase.ValFS(fRsSum("SumQTy") & ""))
                ' When chkAmtNo0 is checked, an item whose amount sums to 0 is skipped entirely:
                ' it prints no line, and neither its quantity nor its amount reaches the totals.
                If chkAmtNo0.Checked Then If amt = 0 Then GoTo GetNextItem
                sItem = sItem & fRs("ItemName") & "#"
                sItem = sItem & CStr(iQty) & "#"
                sItem = sItem & bmBase.FormatFS(amt, bmBase.gAmtFmt)  '2009/04/03
                ' typeAmt and sumQty feed this category's subtotal row, while sumAmt keeps running
                ' across categories.
                typeAmt = typeAmt + amt
                sumQty = sumQty + iQty
                sumAmt = sumAmt + amt
                fglist.AddItem(sItem)

GetNextItem:
                fRs.MoveNext()
            Loop
            ' The flag is cleared before jumping back to ItemAmtQty. That way the unmatched names
            ' are processed once, and the loop then falls through to the subtotal instead of
            ' running this query again.
            If bPrintBackOrder Then
                bPrintBackOrder = False
                vSQL = "Select distinct i.itemname" '2010/02/10 改OVER多了
                vSQL = vSQL & " From orderi i left join menuitem mi"
                vSQL = vSQL & "   on i.typeno = mi.typeno and i.itemname = mi.itemname"
                vSQL = vSQL & " Where i.OrderDate >= " & FitsDB.goFC.QuotDate(DateB)
                vSQL = vSQL & "   AND i.OrderDate <= " & FitsDB.goFC.QuotDate(DateE)
                vSQL = vSQL & "   AND i.TypeNo = " & bmBase.ValFS(sTypeNo)
                ' The left join keeps order lines whose item name and type have no MENUITEM match,
                ' and requiring a null mi.itemname leaves only those. distinct returns each such
                ' name once.
                vSQL = vSQL & "   AND mi.itemname is null"
                fRs = FitsDB.goFC.Execute(vSQL)
                ' If no name is unmatched, fRs is already at EOF and the jump is skipped.
                If Not fRs.EOF Then GoTo ItemAmtQty
            End If

            '合計
            sItem = _T("合 計:#")
            ' Example: two items with 3 and 5 units and amounts of 120 and 200 give the row "合
            ' 計:#8#" followed by 320 formatted by FormatFS, and grandTA grows by 320.
            sItem = sItem & CStr(sumQty) & "#" & bmBase.FormatFS(typeAmt, bmBase.gAmtFmt)
            fglist.AddItem(sItem)
            grandTA = grandTA + typeAmt
        Next FF

        With fFrm.vsp
            .StartDoc()
            .DocName = _T("類別銷售統計表")
            .MarginLeft = 300
            .MarginRight = 150
            .CurrentY = .CurrentY + 200
            .FontSize = 12
            .FontBold = True
            .TextAlign = TextAlignSettings.taCenterBottom
            .Paragraph = _T("類別銷售統計表")
            .FontBold = False
            .FontSize = 10
            .Paragraph = _T("期間:") & DateB & _T(" 至 ") & DateE
            ' Three columns hold item name, quantity and amount; # separates columns and ; ends a
            ' row, matching TableSep.
            sFmt = "<1800#>700#>900;"
            S = _T("品 項 名 稱#數量#金額;")
            For FF = 1 To fglist.Rows - 1
                s1 = fglist(FF, 0)
                sTypeName = fglist(FF, 1)
                ' Reading columns 0 to 2 as one range returns the #-joined text, and the added ";"
                ' closes the table row.
                sMsg = fglist.Cell(CellPropertySettings.flexcpText, FF, 0, FF, 2) & ";" '2011/10/27
                ' A header row prints the category label and name as a paragraph, followed by the
                ' heading row S. Every other row, item or subtotal, prints as one table row under
                ' heading S.
                If fglist.RowData(FF) = "T" Then
                    .CurrentY = .CurrentY + 400
                    .FontSize = 12
                    .TextAlign = TextAlignSettings.taLeftBottom
                    .Paragraph = "  " & s1 & ": " & sTypeName
                    .CurrentY = .CurrentY + 100
                    .TextAlign = TextAlignSettings.taCenterBottom
                    .AddTable(sFmt, "", S)
                    fFrm.AddFGLine(S)
                    .FontBold = False : .FontSize = 10
                Else
                    .AddTable(sFmt, S, sMsg, "", "", True)
                    fFrm.AddFGLine(sMsg)
                End If
            Next
            .CurrentY = .CurrentY + 300
            .FontSize = 12 : .FontBold = True
            ' grandTA is the sum of the category subtotals, so it follows the same skips as the
            ' rows above it.
            .Paragraph = _T("總 金 額 = ") & bmBase.FormatFS(grandTA, bmBase.gAmtFmt)
            sItem = _T("總 金 額 = ") & bmBase.FormatFS(grandTA, bmBase.gAmtFmt)
            fFrm.AddFGLine(sItem)

            .EndDoc()
        End With
        fFrm.ShowDialog()
' Execution reaches this label both after the dialog closes and after an error, so the CSV save
' and cursor reset happen either way. On Error Resume Next stops a failing save from entering the
' error handler again.
ExitSub:
        On Error Resume Next
        ' The file is written to the DAT folder beside the application folder. It holds fglist as
        ' filled: header, item and subtotal rows, but not the grand total.
        fglist.SaveGrid(App.Path & "\..\DAT\" & _T("類別銷售統計表") & ".CSV", C1.Win.C1FlexGrid.FileFormatEnum.TextComma)
        sFile = _T("存檔名稱:") & "..\DAT\" & _T("類別銷售統計表") & ".CSV"
        Me.Cursor = Cursors.Default
        Exit Sub
ErrHand:
        bmBase.ErrorProc("fmBK0309_cmdPrint_TM88_Click")
        GoTo ExitSub
        Resume Next
    End Sub

    ''' <summary>
    ''' The body is empty. chkNoCancelItem is only read when cmdPrint_TM88_Click runs, so toggling
    ''' it has no immediate effect.
    ''' </summary>
    Private Sub chkNoCancelItem_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkNoCancelItem.CheckedChanged

    End Sub


    ''' <summary>
    ''' Reports sales per service type over the period, with each type's amount and its share of the
    ''' total. Both the overall sum and the per-type sums come from ORDERI under the same filters.
    ''' </summary>
    Private Sub cmdSaleOutRpt_Click(sender As System.Object, e As System.EventArgs) Handles cmdSaleOutRpt.Click
        On Error GoTo ErrHand
        Dim fFrm As frmVSPBlank
        Dim fRs As FitsRS
        Dim vPrinter As Object
        Dim sDateB As String = txtDateB.Text
        Dim sDateE As String = txtDateE.Text
        Me.Cursor = Cursors.WaitCursor

        DoEvents()
        fFrm = New frmVSPBlank

        ' The saved printer is applied first, and a non-empty txtPrinter overrides it. A name that
        ' is not installed is ignored, and the earlier choice stays.
        vPrinter = GetSetting("AP7", "KP", "CPrinter", "")
        If vPrinter <> "" Then
            If fFrm.IsPrinterInstalled(vPrinter) Then fFrm.vsp.Device = vPrinter
        End If

        If txtPrinter.Text <> "" Then
            vPrinter = txtPrinter.Text
            If fFrm.IsPrinterInstalled(vPrinter) Then fFrm.vsp.Device = vPrinter
        End If

        fFrm.fvHeader = _T("內用外帶統計表")
        fFrm.fvProgID = App.EXEName & ""
        fFrm.ResetPage(10, "")
        Dim sFmt, s, sItem As String
        Dim pct, sServType, tAmt, sumAmt As Object

        With fFrm.vsp
            .MarginLeft = 500
            .MarginRight = 500
            .StartDoc()
            .TableSep = "#;"
            .TextAlign = TextAlignSettings.taCenterBottom
            ' Wide paper gets two columns and a wider table. Narrow paper gets one column, a
            ' narrower table and the period split over two lines.
            If .PageWidth > 5000 Then
                .Columns = 2
                .FontSize = 13 : .FontBold = True
                .Paragraph = fFrm.fvHeader
                fFrm.AddFGLine(fFrm.fvHeader)
                .FontSize = 11 : .FontBold = True : .TextAlign = TextAlignSettings.taLeftTop
                .Paragraph = _T("店名: ") & bmBK3.gStoreID
                sItem = _T("店名: ") & bmBK3.gStoreID
                fFrm.AddFGLine(sItem)
                .Paragraph = _T("期間: ") & sDateB & "-" & sDateE
                sItem = _T("期間: ") & sDateB & "-" & sDateE
                fFrm.AddFGLine(sItem)
                .FontSize = 11 : .FontBold = False
                sFmt = "1500#>1600#>1000;"
                s = _T("項  目#金額#比率;")
            Else
                .FontSize = 10 : .FontBold = True
                .Paragraph = fFrm.fvHeader
                fFrm.AddFGLine(fFrm.fvHeader)
                .TextAlign = TextAlignSettings.taLeftTop
                sItem = _T("店名: ") & bmBK3.gStoreID
                .Paragraph = sItem
                fFrm.AddFGLine(sItem)
                .Paragraph = _T("期間: ") & sDateB
                .Paragraph = "       " & "- " & sDateE
                sItem = _T("期間: ") & sDateB & "-" & sDateE
                fFrm.AddFGLine(sItem)
                .FontSize = 12 : .FontBold = False
                .Columns = 1
                sFmt = "<1200#>1300#>900;"
                s = _T("項  目#金額#比率;")
                .TextAlign = TextAlignSettings.taCenterBottom
            End If

            .Paragraph = _T("(不含預收/抵扣及支出項)")
            sItem = _T("(不含預收/抵扣及支出項)")
            fFrm.AddFGLine(sItem)
            .AddTable(sFmt, "", s, "", "", True)
            fFrm.AddFGLine(s)
            '計算總數
            '2011/12/19
            '不同RefKPType代表不同收入
            vSQL = "Select  Sum(Amt) as SumAmt From ORDERI "
            ' Lines with RefKPType 'NI' and lines with a negative price are excluded here and in
            ' the grouped query below, so the service-type amounts add up to this total.
            vSQL = vSQL & " where OrderDate >= " & FitsDB.goFC.QuotDate(sDateB)
            vSQL = vSQL & "   AND OrderDate <= " & FitsDB.goFC.QuotDate(sDateE)
            vSQL = vSQL & "   AND RefKPType <> 'NI' "
            vSQL = vSQL & "   AND Price >= 0 "
            fRs = FitsDB.goFC.Execute(vSQL)
            If fRs.EOF Then
                sumAmt = 0
            Else
                sumAmt = bmBase.ValFS(fRs("SumAmt") & "")
            End If

            vSQL = "Select servtype , Sum(Amt) as SumAmt"
            vSQL = vSQL & " From ORDERI "
            vSQL = vSQL & " where OrderDate >= " & FitsDB.goFC.QuotDate(sDateB)
            vSQL = vSQL & "   AND OrderDate <= " & FitsDB.goFC.QuotDate(sDateE)
            vSQL = vSQL & "   AND RefKPType <> 'NI' "
            vSQL = vSQL & "   AND Price >= 0 "
            vSQL = vSQL & " GROUP By servtype"
            vSQL = vSQL & " Order BY servtype"
            fRs = FitsDB.goFC.Execute(vSQL)
            Do While Not fRs.EOF
                sServType = fRs("ServType") & ""
                tAmt = bmBase.ValFS(fRs("SumAmt") & "")
                ' A blank service type is reported under the dine-in label.
                If sServType = "" Then
                    sServType = _T("內用")
                End If

                ' A zero total sets every share to 0 instead of dividing by zero.
                If sumAmt = 0 Then
                    pct = 0
                Else
                    ' Shares are truncated to two decimals. For example, tAmt 1234 of sumAmt 5000
                    ' gives 1234*10000/5000 = 2468, printed as 24.68. One third gives 3333.33,
                    ' truncated to 3333, printed as 33.33.
                    pct = Int((tAmt * 10000 / sumAmt) + 0.0) / 100
                End If
                sItem = sServType & "#"
                sItem = sItem & bmBase.FormatFS(tAmt, bmBase.gAmtFmt) & "#" '2009/04/03
                sItem = sItem & pct & "%;"
                .AddTable(sFmt, s, sItem, "", "", True)
                fFrm.AddFGLine(sItem)
                fRs.MoveNext()
            Loop
            '總和
            sItem = _T(" 合 計#")
            sItem = sItem & bmBase.FormatFS(sumAmt, bmBase.gAmtFmt) & "#" '2009/04/03
            ' The total row prints a fixed 100%, not the sum of the shares printed above it.
            sItem = sItem & "100%;"
            .AddTable(sFmt, s, sItem, "", "", True)
            fFrm.AddFGLine(sItem)
            .Columns = 1
            .EndDoc()
        End With
        ' The cursor is restored before the modal dialog opens, and again at ExitSub for the error
        ' path.
        Me.Cursor = Cursors.Default
        fFrm.ShowDialog()
ExitSub:
        On Error Resume Next
        Me.Cursor = Cursors.Default
        Exit Sub
ErrHand:
        Call bmBase.ErrorProc("fmBK0309_cmdSaleOutRpt_Click")
        GoTo ExitSub
        Resume Next
    End Sub

    ''' <summary>
    ''' Lists quantity and amount by remark. If fgMenuItem has no data rows, it reports across all
    ''' items; otherwise it reports per item name in column 1. Both modes add into TQty and TAmt.
    ''' </summary>
    Private Sub cmdGroupByRemark_Click(sender As System.Object, e As System.EventArgs) Handles cmdGroupByRemark.Click
        On Error GoTo ErrHand
        Dim fFrm As frmVSPBlank
        Dim fRs As FitsRS
        Dim sErr, sPrinter As String
        Dim sDateB As String = txtDateB.Text
        Dim sDateE As String = txtDateE.Text
        Me.Cursor = Cursors.WaitCursor
        fFrm = New frmVSPBlank
        fFrm.ResetPage(10, "")
        ' This report reads the printer from the "BK3" settings key, not "AP7". If that printer is
        ' not installed, the user is told and printing continues on the form's current device.
        sPrinter = GetSetting("BK3", "KP", "CPrinter", "")
        If fFrm.IsPrinterInstalled(sPrinter) = False Then
            sErr = "帳單印表機未安裝:" & sPrinter
            MsgBox(sErr, vbInformation)
        Else
            fFrm.vsp.Device = sPrinter
        End If

        Dim sFmt, sItem, sItemName, S As String
        Dim i As Integer
        Dim Amt, Qty, TAmt, TQty As Decimal
        Dim sRemark As Object

        With fFrm.vsp
            '2010/4/7
            .FontName = "細明體"
            .TableSep = "#;"
            ' Paper narrower than 8000 gets a smaller left margin.
            If .PaperWidth < 8000 Then .MarginLeft = 300
            .StartDoc()
            ' The header passed to fFrm includes the period in YYYYMMDD form, while the printed
            ' title does not.
            S = "單品備註分析表" & FormatFS(sDateB, "YYYYMMDD") & "-" & FormatFS(sDateE, "YYYYMMDD")
            fFrm.fvHeader = S
            .FontSize = 16 : .FontBold = True
            .TextAlign = TextAlignSettings.taLeftBottom
            S = "   單品備註分析表"
            .Paragraph = S
            fFrm.AddFGLine(S)
            .FontSize = 10
            .CurrentY = .CurrentY + 200
            S = "期間: " & sDateB & "-" & sDateE
            .Paragraph = S
            fFrm.AddFGLine(S)
            .CurrentY = .CurrentY + 100
            .LineSpacing = 120 : .SpaceBefore = 70
            .TextAlign = TextAlignSettings.taLeftBottom
            .FontBold = False
            ' Rows <= 1 means the grid holds only its header row, which selects the all-items
            ' mode.
            If fgMenuItem.Rows <= 1 Then
                sFmt = "<2000#>700#>1000;"
                sItem = "口味備註#數量#金額;"
                .AddTable(sFmt, "", sItem)
                fFrm.AddFGLine(sItem)
                TQty = 0 : TAmt = 0
                '計算總數
                vSQL = "Select Remark , Sum(Qty) as SumQty, Sum(Amt) as SumAmt"
                ' Only non-empty remarks are grouped here, largest total quantity first.
                vSQL = vSQL & " From orderi"
                vSQL = vSQL & " Where Remark <> '' "
                vSQL = vSQL & "   AND OrderDate >= " & FitsDB.goFC.QuotDate(sDateB)
                vSQL = vSQL & "   AND OrderDate <= " & FitsDB.goFC.QuotDate(sDateE)
                vSQL = vSQL & " Group BY Remark"
                vSQL = vSQL & " Order BY SumQty desc "
                fRs = FitsDB.goFC.Execute(vSQL)
                Do While Not fRs.EOF
                    sRemark = fRs("Remark") & ""
                    Qty = ValFS(fRs("SumQTy") & "")
                    Amt = ValFS(fRs("SumAmt") & "")
                    TQty = TQty + Qty
                    TAmt = TAmt + Amt
                    S = sRemark & "#"
                    S = S & CStr(Qty) & "#"
                    S = S & bmBase.FormatFS(Amt, bmBase.gAmtFmt) & ";" '2009/04/03
                    .AddTable(sFmt, sItem, S, "", "", True)
                    fFrm.AddFGLine(S)
                    fRs.MoveNext()
                Loop
            Else
                sFmt = "<1500#>700#>600#>900;"
                sItem = "品項名稱#備註#數量#金額;"
                .AddTable(sFmt, "", sItem)
                fFrm.AddFGLine(sItem)
                TQty = 0 : TAmt = 0
                For i = 1 To fgMenuItem.Rows - 1
                    sItemName = fgMenuItem(i, 1)
                    ' Blank names are skipped. A name listed twice is queried, printed and added
                    ' to the totals twice.
                    If Trim(sItemName) = "" Then Continue For
                    '計算總數
                    vSQL = "Select ItemName, Remark , Sum(Qty) as SumQty, Sum(Amt) as SumAmt"
                    ' Unlike the all-items mode, this query has no Remark filter, so an empty
                    ' remark forms its own group for the item.
                    vSQL = vSQL & " From orderi"
                    vSQL = vSQL & " Where ItemName = " & QuotStr(sItemName)
                    vSQL = vSQL & "   AND OrderDate >= " & FitsDB.goFC.QuotDate(sDateB)
                    vSQL = vSQL & "   AND OrderDate <= " & FitsDB.goFC.QuotDate(sDateE)
                    vSQL = vSQL & " Group BY ItemName, Remark"
                    fRs = FitsDB.goFC.Execute(vSQL)
                    Do While Not fRs.EOF
                        sRemark = fRs("Remark") & ""
                        ' sItemName is overwritten with the name as stored in ORDERI; the grid
                        ' value is read again on the next pass of the For loop.
                        sItemName = fRs("ItemName") & ""
                        Qty = ValFS(fRs("SumQTy") & "")
                        Amt = ValFS(fRs("SumAmt") & "")
                        TQty = TQty + Qty
                        TAmt = TAmt + Amt
                        S = sItemName & "#"
                        S = S & sRemark & "#"
                        S = S & CStr(Qty) & "#"
                        S = S & bmBase.FormatFS(Amt, bmBase.gAmtFmt) & ";"  '2009/04/03
                        .AddTable(sFmt, sItem, S, "", "", True)
                        fFrm.AddFGLine(S)
                        fRs.MoveNext()
                    Loop
                Next
            End If
            .FontSize = 11 : .FontBold = False
            .CurrentY = .CurrentY + 200
            ' TQty and TAmt cover every row printed above, in either mode.
            S = "合計總數量: " & CStr(TQty)
            .Paragraph = S
            fFrm.AddFGLine(S)
            S = "合計總金額: " & bmBase.FormatFS(TAmt, bmBase.gAmtFmt)
            .Paragraph = S
            fFrm.AddFGLine(S)
            .CurrentY = .CurrentY + 50
            .EndDoc()
        End With
        Me.Cursor = Cursors.Default
        fFrm.ShowDialog()
ExitSub:
        On Error Resume Next
        Me.Cursor = Cursors.Default
        Exit Sub
ErrHand:
        Call bmBase.ErrorProc("fmBK0309_cmdGroupByRemark_Click")
        GoTo ExitSub
        Resume Next
    End Sub

End Class
