' Prints a category sales report for the date range in txtDateB and txtDateE through a frmVSPBlank
' preview form, sending most printed lines both to the VSPrinter document and to frm.AddFGLine.
' For each row of fgType (only selected rows when chkPrintSelect is checked) it prints the grouped
' item sales of that type with a subtotal, and adds a heading row to fglist. A grouping query over
' ORDERI finds each item, price type and price cap combination, and a second query per combination
' sums its quantity and amount. Sales whose TypeNo is not among the printed types then form one
' extra section, followed by an optional note about unmatched items and the grand total amount.
' The preview is shown modally and disposed on both normal and error exit.
Imports C1.Win.C1FlexGrid
Imports C1.Win.C1FlexGrid.Classic

Partial Public Class fmAP309
    Inherits System.Windows.Forms.Form

    Private Sub cmdTypeOrder2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTypeOrder2.Click


        ' Any runtime error jumps to ErrProc, which reports it and resumes at ExitProc so the
        ' cursor is restored and the preview form is disposed.
        On Error GoTo ErrProc

        Dim frm As frmVSPBlank
        Dim FS As FitsRS
        Dim FS2 As FitsRS
        Dim sTemp As String = ""
        Dim sTemp2 As Object = ""
        Dim StrPrinter As Object
        Dim StartDate As Object
        Dim EndDate As Object
        Dim StrFmt As String
        Dim StrHead As String
        Dim Qty As Object
        Dim Amt As Object
        Dim SumQty As Object
        Dim SumAmt As Object
        Dim vTypeAllAmt As Object
        Dim vTypeName As Object
        Dim vTypeNo As Object
        Dim vItemNo As Object
        Dim vItemName As Object
        Dim vPriceType As Object
        Dim vPriceCap As Object
        Dim iRow As Integer
        Dim vNA As Object
        Dim vList As Object

        ' The raw text of both date boxes is used as given, both in the printed period line and in
        ' every query through goFC.QuotDate.
        StartDate = txtDateB.Text
        EndDate = txtDateE.Text

        frm = New frmVSPBlank

        'Windows的預設印表機
        '從登錄檔中取出印表機名稱 Start 
        StrPrinter = GetSetting("AP7", "KP", "CPrinter", "")
        ' When the registry holds no printer name or the named printer is not installed,
        ' vsp.Device is left unchanged.
        If frm.IsPrinterInstalled(StrPrinter) = False Then
        Else
            frm.vsp.Device = StrPrinter
        End If


        Me.Cursor = Cursors.WaitCursor


        frm.ResetPage(10)
        frm.fvHeader = _T("類別銷售盤點表")
        With frm.vsp
            .StartDoc()                           '開始連續列印
            ' With "#;" as TableSep, each AddTable string uses # between columns and ; to end a
            ' row, as in the "項#單品名稱#數量#金額;" header.
            .TableSep = "#;"
            .TextAlign = VSPrinter8Lib.TextAlignSettings.taCenterMiddle
            .MarginLeft = 350
            .LineSpacing = 110

            .Paragraph = ""
            .FontBold = True
            .FontSize = 12
            .Paragraph = _T("類別銷售盤點表")              '報表名稱
            sTemp2 = _T("類別銷售盤點表")
            frm.AddFGLine(sTemp2)

            .Paragraph = _T("店別") & ": " & bmBK3.gStoreID
            sTemp2 = _T("店別") & ": " & bmBK3.gStoreID
            frm.AddFGLine(sTemp2)

            .FontSize = 10
            .Paragraph = _T("期間") & ": " & StartDate & "-" & EndDate
            sTemp2 = _T("期間") & ": " & StartDate & "-" & EndDate
            frm.AddFGLine(sTemp2)
            '=============== Start Here ===============
            .MarginLeft = 720

            ' SumAmt is the grand total across every type section, including the extra section
            ' after the loop; vList gathers the printed type numbers as "3,5," for the later NOT
            ' IN filter.
            SumAmt = 0
            vList = ""
            For iRow = 1 To fgType.Rows - 1
                ' With chkPrintSelect checked, unselected rows are skipped entirely, so their type
                ' numbers stay out of vList and their sales fall into the extra section after the
                ' loop.
                If chkPrintSelect.Checked = True And fgType.IsSelected(iRow) = False Then
                    GoTo LOOP_Next
                End If

                vTypeNo = fgType.Item(iRow, 1)   '類別編號
                vTypeName = fgType.Item(iRow, 2)   '類別名稱
                vList = vList & vTypeNo & ","

                sTemp2 = _T("類 別") & vbTab & vTypeName
                ' Only the type heading goes into fglist, as two centred cells, with RowData "T"
                ' marking the row as a type line.
                fglist.AddItem(sTemp2)
                fglist.Cell(CellPropertySettings.flexcpAlignment, fglist.Rows - 1, 0) = TextAlignEnum.CenterCenter
                fglist.Cell(CellPropertySettings.flexcpAlignment, fglist.Rows - 1, 1) = TextAlignEnum.CenterCenter
                fglist.RowData(fglist.Rows - 1) = "T"


                .CurrentY = .CurrentY + 200      '增加空白行
                .CurrentX = .MarginLeft
                .FontBold = True
                .FontSize = 11
                .TextAlign = VSPrinter8Lib.TextAlignSettings.taCenterMiddle
                .Paragraph = _T("類別") & ": " & vTypeName & "(" & _T("編號") & vTypeNo & ")"
                sTemp2 = _T("類別") & ": " & vTypeName & "(" & _T("編號") & vTypeNo & ")"
                frm.AddFGLine(sTemp2)

                .CurrentY = .CurrentY + 50      '增加空白行
                .FontBold = False
                .FontSize = 10

                ' Both per-type totals restart for each type. SumAmt is not reset here, because it
                ' keeps the grand total.
                vTypeAllAmt = 0
                SumQty = 0

                ' Column layout for the item table: centred item number, left-aligned name, and
                ' right-aligned quantity and amount, with the numbers giving the column widths.
                StrFmt = "^400#<1650#>600#>850;"
                StrHead = _T("項#單品名稱#數量#金額;")

                .CurrentY = .CurrentY + 100      '增加空白行
                .TextAlign = VSPrinter8Lib.TextAlignSettings.taJustMiddle
                .AddTable(StrFmt, " ", StrHead, " ", Color.Yellow, " ")
                frm.AddFGLine(StrHead)
                ' The left join keeps order lines whose type and item name no longer match a
                ' MenuItem row. Their ItemNo comes back null, so they are printed with "X" instead
                ' of an item number.
                vSQL = "Select mi.ItemNo, i.ItemName, i.PriceType, i.PriceCap, Sum(i.Qty) as SumQty "
                vSQL = vSQL & " From ORDERI i left Join MenuItem mi "
                vSQL = vSQL & "   ON (i.TypeNo = mi.TypeNo and i.ItemName = mi.ItemName ) "
                vSQL = vSQL & " Where i.TypeNo = " & ValFS(vTypeNo)
                vSQL = vSQL & "   AND i.OrderDate >= " & goFC.QuotDate(StartDate)
                vSQL = vSQL & "   AND i.OrderDate <= " & goFC.QuotDate(EndDate)
                vSQL = vSQL & " GROUP BY mi.ItemNo, i.ItemName, i.PriceType, i.PriceCap"
                vSQL = vSQL & " Order BY mi.ItemNo, i.ItemName, i.PriceType, i.PriceCap"

                FS = goFC.Execute(vSQL, 0)
                vItemNo = 0
                Do Until FS.EOF
                    vItemNo = FS.Item("ItemNo") & ""
                    vItemName = FS.Item("ItemName") & ""
                    vPriceType = FS.Item("PriceType") & ""
                    vPriceCap = FS.Item("PriceCap") & ""
                    ' vNA is never reset during the run, so a single unmatched item in any section
                    ' makes the footnote print once at the end.
                    If vItemNo = "" Then
                        vNA = "Y"
                    End If

                    ' Sums Qty and Amt for exactly one grouped combination. For example, name "A"
                    ' with price cap "L" within the type and date range yields one row of totals.
                    vSQL = "Select Sum(Qty) as SumQty, Sum(Amt) as SumAmt "
                    vSQL = vSQL & " From OrderI "
                    vSQL = vSQL & " Where TypeNo = " & ValFS(vTypeNo)
                    vSQL = vSQL & "   AND ItemName = " & QuotStr(vItemName)
                    vSQL = vSQL & "   AND PriceType = " & QuotStr(vPriceType)
                    vSQL = vSQL & "   AND PriceCap = " & QuotStr(vPriceCap)
                    vSQL = vSQL & "   AND OrderDate >= " & goFC.QuotDate(StartDate)
                    vSQL = vSQL & "   AND OrderDate <= " & goFC.QuotDate(EndDate)
                    FS2 = goFC.Execute(vSQL, 0)

                    Amt = ValFS(FS2.Item("SumAmt") & "")
                    Qty = ValFS(FS2.Item("SumQty") & "")

                    ' With chkAmtNo0 checked, a zero-amount combination is skipped before the
                    ' totals are updated, so its quantity is also left out of the subtotal
                    ' quantity.
                    If chkAmtNo0.Checked = True Then
                        If Amt = 0 Then
                            GoTo NextRec
                        End If
                    End If

                    sTemp2 = ""
                    If vItemNo = "" Then
                        sTemp2 = sTemp2 & "X" & "#"
                    Else
                        sTemp2 = sTemp2 & vItemNo & "#"
                    End If
                    ' A non-empty price cap is appended to the name, so "A" with cap "L" prints as
                    ' "A-L". Combinations that share a name but differ only in price type print
                    ' with the same label on separate rows.
                    If vPriceCap = "" Then
                        sTemp2 = sTemp2 & vItemName & "#"
                    Else
                        sTemp2 = sTemp2 & vItemName & "-" & vPriceCap & "#"
                    End If
                    sTemp2 = sTemp2 & Qty & "#"
                    sTemp2 = sTemp2 & Amt & ";"
                    .AddTable(StrFmt, StrHead, sTemp2, " ", " ", True)
                    frm.AddFGLine(sTemp2)

                    ' Row amounts are printed unformatted, while the subtotal row below formats
                    ' vTypeAllAmt as "#,##0".
                    vTypeAllAmt = vTypeAllAmt + Amt
                    SumQty = SumQty + Qty
NextRec:
                    FS.MoveNext()
                Loop


                'Sum
                sTemp2 = ""
                ' The subtotal row leaves the item column empty, labels the name column 合計, and
                ' shows the type's quantity and formatted amount.
                sTemp2 = sTemp2 & "" & "#"
                sTemp2 = sTemp2 & _T("合計") & "#"
                sTemp2 = sTemp2 & SumQty & "#"
                sTemp2 = sTemp2 & FormatFS(vTypeAllAmt, "#,##0") & ";"
                ' Adds each type's subtotal to the grand total before the blank separator line is
                ' written.
                SumAmt = SumAmt + vTypeAllAmt
                .AddTable(StrFmt, StrHead, sTemp2, " ", " ", True)
                frm.AddFGLine(sTemp2)

                sTemp2 = ""
                frm.AddFGLine(sTemp2)
LOOP_Next:
            Next

            ' Drops the trailing comma so that "3,5," becomes "3,5" and can be placed in the NOT
            ' IN list.
            If RightFS(vList, 1) = "," Then
                vList = LeftFS(vList, Len(vList) - 1)
            End If

            ' vList is non-empty only if at least one type was printed, which also guarantees that
            ' StrFmt and StrHead were set in the loop and can be reused here.
            If vList <> "" Then
                .CurrentY = .CurrentY + 200      '增加空白行
                .CurrentX = .MarginLeft
                .FontBold = True
                .FontSize = 11
                .TextAlign = VSPrinter8Lib.TextAlignSettings.taCenterMiddle
                .Paragraph = _T("類別: 已刪除(NA)")
                sTemp2 = _T("類別: 已刪除(NA)")
                frm.AddFGLine(sTemp2)

                .CurrentY = .CurrentY + 50      '增加空白行
                .FontBold = False
                .FontSize = 10

                vTypeAllAmt = 0
                SumQty = 0

                .CurrentY = .CurrentY + 100      '增加空白行
                .TextAlign = VSPrinter8Lib.TextAlignSettings.taJustMiddle
                .AddTable(StrFmt, " ", StrHead, " ", Color.Yellow, " ")
                frm.AddFGLine(StrHead)
                vSQL = "Select mi.ItemNo, i.ItemName, i.PriceType, i.PriceCap, Sum(i.Qty) as SumQty "
                vSQL = vSQL & " From ORDERI i left Join MenuItem mi "
                vSQL = vSQL & "   ON (i.TypeNo = mi.TypeNo and i.ItemName = mi.ItemName ) "
                ' Covers every order line in the date range whose TypeNo is not one of the printed
                ' types, grouped by item the same way as the per-type sections.
                vSQL = vSQL & " Where i.TypeNo not in ( " & vList & ") "
                vSQL = vSQL & "   AND i.OrderDate >= " & goFC.QuotDate(StartDate)
                vSQL = vSQL & "   AND i.OrderDate <= " & goFC.QuotDate(EndDate)
                vSQL = vSQL & " GROUP BY mi.ItemNo, i.ItemName, i.PriceType, i.PriceCap"
                vSQL = vSQL & " Order BY mi.ItemNo, i.ItemName, i.PriceType, i.PriceCap"

                FS = goFC.Execute(vSQL, 0)
                Do Until FS.EOF
                    vItemNo = FS.Item("ItemNo") & ""
                    vItemName = FS.Item("ItemName") & ""
                    vPriceType = FS.Item("PriceType") & ""
                    vPriceCap = FS.Item("PriceCap") & ""
                    If vItemNo = "" Then
                        vNA = "Y"
                    End If

                    ' Uses the same NOT IN filter as the grouping query, so the totals for a name
                    ' can combine lines from several non-printed types.
                    vSQL = "Select Sum(Qty) as SumQty, Sum(Amt) as SumAmt "
                    vSQL = vSQL & " From OrderI "
                    vSQL = vSQL & " Where ItemName = " & QuotStr(vItemName)
                    vSQL = vSQL & "   AND TypeNo not in ( " & vList & ") "
                    vSQL = vSQL & "   AND PriceType = " & QuotStr(vPriceType)
                    vSQL = vSQL & "   AND PriceCap = " & QuotStr(vPriceCap)
                    vSQL = vSQL & "   AND OrderDate >= " & goFC.QuotDate(StartDate)
                    vSQL = vSQL & "   AND OrderDate <= " & goFC.QuotDate(EndDate)
                    FS2 = goFC.Execute(vSQL, 0)
                    Amt = ValFS(FS2.Item("SumAmt") & "")
                    Qty = ValFS(FS2.Item("SumQty") & "")

                    If chkAmtNo0.Checked = True Then
                        If Amt = 0 Then
                            GoTo NextRec1
                        End If
                    End If

                    sTemp2 = ""
                    If vItemNo = "" Then
                        sTemp2 = sTemp2 & "X" & "#"
                    Else
                        sTemp2 = sTemp2 & vItemNo & "#"
                    End If
                    If vPriceCap = "" Then
                        sTemp2 = sTemp2 & vItemName & "#"
                    Else
                        sTemp2 = sTemp2 & vItemName & "-" & vPriceCap & "#"
                    End If
                    sTemp2 = sTemp2 & Qty & "#"
                    sTemp2 = sTemp2 & Amt & ";"
                    .AddTable(StrFmt, StrHead, sTemp2, " ", " ", True)
                    frm.AddFGLine(sTemp2)

                    vTypeAllAmt = vTypeAllAmt + Amt
                    SumQty = SumQty + Qty
NextRec1:
                    FS.MoveNext()
                Loop


                'Sum
                sTemp2 = ""
                sTemp2 = sTemp2 & "" & "#"
                sTemp2 = sTemp2 & _T("合計") & "#"
                sTemp2 = sTemp2 & SumQty & "#"
                sTemp2 = sTemp2 & FormatFS(vTypeAllAmt, "#,##0") & ";"
                SumAmt = SumAmt + vTypeAllAmt
                .AddTable(StrFmt, StrHead, sTemp2, " ", " ", True)
                frm.AddFGLine(sTemp2)

                sTemp2 = ""
                frm.AddFGLine(sTemp2)
            End If

            ' The footnote explains that X in the item column means the item is no longer in the
            ' current menu.
            If vNA = "Y" Then
                .CurrentY = .CurrentY + 200
                sTemp = _T("*(項次欄若是X,表示那個項目已經被刪除掉, 不存在現有MENU中了)*")
                .Paragraph = sTemp
                frm.AddFGLine(sTemp)
            End If

            .Paragraph = ""
            sTemp2 = ""
            frm.AddFGLine(sTemp2)

            ' The grand total uses gAmtFmt, while each subtotal is formatted as "#,##0".
            .Paragraph = " [" & _T("銷售金額合計") & ":" & FormatFS(SumAmt, gAmtFmt) & "] "
            sTemp2 = " [" & _T("銷售金額合計") & ":" & FormatFS(SumAmt, gAmtFmt) & "] "
            frm.AddFGLine(sTemp2)

            .EndDoc()                             '結束連續列印
        End With

        ' The cursor is reset before the modal preview opens, so it does not stay busy while the
        ' user reads the report.
        Me.Cursor = Cursors.Default
        frm.ShowDialog()
' Reached after the preview closes or after an error. Resume Next keeps the cleanup going even if
' Dispose fails.
ExitProc:
        On Error Resume Next
        Me.Cursor = Cursors.Default
        frm.Dispose()
        Exit Sub
' ErrorProc receives the handler name. Control then resumes at ExitProc, so the preview is not
' shown after a failure.
ErrProc:
        ErrorProc("cmdTypeOrder2_Click")
        Resume ExitProc
        Resume Next
    End Sub

End Class
