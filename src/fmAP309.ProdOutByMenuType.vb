' Builds and previews a production-out report for a date range, grouped by menu type, with each
' item's quantity, unit price and amount. One click handler does it all: it opens a print preview
' form, picks the printer, lays out the page, runs one grouped query, and walks the rows in type
' order. Each printed line is also passed to the preview form through AddFGLine. A subtotal is
' written at each type change and after the loop, then a grand total. Any error jumps to a handler
' that reports it and restores the cursor.
Partial Public Class fmAP309
    Inherits System.Windows.Forms.Form

    Private Sub cmdProdOutByMenuType_Click(sender As System.Object, e As System.EventArgs) Handles cmdProdOutByMenuType.Click
        Dim vPrice1Cap, vPrice2Cap, vPrice3Cap As Object
        Dim vSumAmt, vSumCnt, vTypeName, sLastTyp, vSumSumAmt As Object
        Dim sDate2, iQty, iAmt, sPrice1, sTypeNo, sItemName As Object
        Dim rb, rs2 As FitsRS
        Dim sDate, eDate As Object, sCPrinter As Object
        On Error GoTo MyErrHand  '有Error到MyErrHand做

        sDate = (Me.txtDateB.Text)
        eDate = (Me.txtDateE.Text)
        sDate2 = CVDate(sDate)

        Me.Cursor = Cursors.WaitCursor
        DoEvents()

        Dim frm As New frmVSPBlank

        ' The saved printer setting is applied first, and a non-empty printer text box then
        ' overrides it. Each is used only if IsPrinterInstalled accepts it, so otherwise the
        ' preview keeps its default device.
        sCPrinter = GetSetting("AP7", "KP", "CPrinter", "")

        If sCPrinter <> "" Then
            If frm.IsPrinterInstalled(sCPrinter) Then
                frm.vsp.Device = sCPrinter
            End If
        End If

        If Me.txtPrinter.Text <> "" Then
            sCPrinter = txtPrinter.Text
            If frm.IsPrinterInstalled(sCPrinter) Then
                frm.vsp.Device = sCPrinter
            End If
        End If

        ' AP52套用
        frm.fvHeader = _T("類別轉出統計表")
        frm.fvProgID = App.EXEName & "_ProdOutByMenuType"
        frm.ResetPage(10)

        Dim sFmt, sHeader, sLine
        With frm.vsp
            .MarginLeft = 500
            .MarginRight = 500
            .StartDoc()
            .TableSep = "#;"
            '-- AP52套用
            If .PageWidth > 5000 Then
                '列印時每頁印2份
                .Columns = 2
                ' Wide pages print two columns with wider table cells. Narrow pages use one
                ' column, smaller fonts and a period split over two lines.
                .FontSize = 11
                .FontBold = True
                .TextAlign = VSPrinter8Lib.TextAlignSettings.taLeftTop
                .Paragraph = _T("    類別轉出統計表")

                .Paragraph = _T("店名") & ": " & gStoreID

                sLine = _T("店名") & ": " & gStoreID
                frm.AddFGLine(sLine)
                .Paragraph = _T("期間") & ": " & sDate & "-" & eDate
                sLine = _T("期間") & ": " & sDate & "-" & eDate
                frm.AddFGLine(sLine)

                .FontSize = 10
                .FontBold = False
                ' Table format: each field is a width separated by #, and > marks a right-aligned
                ' column. Price, quantity and amount are right-aligned.
                sFmt = "2500#>550#>570#>900;"
                sHeader = _T("品  項#單價#數量#金額;")
                frm.AddFGLine(sHeader)
            Else
                '列印時，只印一份
                .FontSize = 10
                .FontBold = True
                .Paragraph = _T("類別轉出統計表")

                'At .vsp, the $(ReportName) is odd long, need to separate into two lines
                .Paragraph = _T("店名") & ": " & gStoreID
                .Paragraph = _T("期間") & ": " & sDate
                .Paragraph = "       - " & eDate
                .FontSize = 9
                .FontBold = False
                .Columns = 1
                '---- AP52套用------------------
                sFmt = "2000#>550#>550#>750;"
                sHeader = "品  項#單價#數量#金額;"
                frm.AddFGLine(sHeader)
                .TextAlign = VSPrinter8Lib.TextAlignSettings.taRightBottom
            End If

            'Main query
            vSumSumAmt = 0
            ' Sales rows are left-joined to MenuItem by item name. The sumamt column is selected,
            ' but each printed amount is recomputed below from MenuItem's Price1.
            bmADODB.vSQL = "select mi.TypeNo, mi.ItemNo, p.ItemName, Sum(p.outqty) as SumQty , sum(p.Price * p.outqty) as sumamt "
            bmADODB.vSQL = vSQL & " From Prodrpt p Left Join MenuItem mi "
            bmADODB.vSQL = vSQL & "   ON ( p.ItemName = mi.ItemName ) "
            bmADODB.vSQL = vSQL & " where p.ProdDate >= " & FitsDB.goFC.QuotDate(sDate)
            bmADODB.vSQL = vSQL & "   AND p.ProdDate <= " & FitsDB.goFC.QuotDate(eDate)
            ' Rows with no matching MenuItem have NULL mi columns, and the IS NULL test keeps them
            ' in the result.
            bmADODB.vSQL = vSQL & "   AND ( mi.KPType is NULL or mi.KPType <> 'NI' )"
            ' Likewise for ItemType, so sales rows with no matching MenuItem are kept.
            bmADODB.vSQL = vSQL & "   AND ( mi.ItemType is NULL or mi.ItemType <> 'NI' )"
            bmADODB.vSQL = vSQL & " GROUP By mi.TypeNo, mi.ItemNo, p.ItemName"
            ' Sorting by TypeNo is required: the loop below detects a new group only when TypeNo
            ' differs from the previous row.
            bmADODB.vSQL = vSQL & " Order BY mi.TypeNo, mi.ItemNo, p.ItemName"

            rb = FitsDB.goFC.Execute(vSQL)
            Do While Not rb.EOF
                sTypeNo = rb("TypeNo") & ""
                If sTypeNo <> sLastTyp Then
                    ' When the type changes, the finished group's subtotal is printed before the
                    ' counters are reset. The first group has no previous type, so nothing is
                    ' printed for it.
                    If sLastTyp <> "" Then
                        sLine = _T("類別") & ": " & vTypeName & _T("#合計#") & vSumCnt & "#" & FormatFS(vSumAmt, gAmtFmt)
                        .AddTable(sFmt, , sLine)
                        frm.AddFGLine(sLine)
                        .Paragraph = ""     'Space
                    End If
                    vSumCnt = 0
                    vSumAmt = 0
                    bmADODB.vSQL = "Select * FROM MENUTYPE"
                    ' A type number missing from MENUTYPE still forms a group, labelled with the
                    ' cancelled placeholder and given blank price captions.
                    bmADODB.vSQL = vSQL & " WHERE TypeNo = " & ValFS(sTypeNo)
                    rs2 = FitsDB.goFC.Execute(vSQL)
                    If rs2.EOF Then
                        vTypeName = _T("(取消)")
                        vPrice1Cap = ""
                        vPrice2Cap = ""
                        vPrice3Cap = ""
                    Else
                        vTypeName = rs2("TypeName") & ""
                        vPrice1Cap = rs2("Price1Cap") & ""
                        vPrice2Cap = rs2("Price2Cap") & ""
                        vPrice3Cap = rs2("Price3Cap") & ""
                    End If
                    sHeader = _T("品項名稱#單價#數量#金額;")
                    .AddTable(sFmt, , sHeader)
                    frm.AddFGLine(sHeader)
                    sLastTyp = sTypeNo
                End If
                sItemName = rb("ItemName") & ""
                iQty = ValFS(rb("SumQty") & "")
                ' The unit price comes from the menu item matching both name and type. If there is
                ' no match, or Price1 is exactly 0.01, NA is shown instead of a number.
                bmADODB.vSQL = "Select * From MENUITEM WHERE ItemName = " & QuotStr(sItemName)
                bmADODB.vSQL = vSQL & " AND TypeNo  = " & ValFS(sTypeNo)
                rs2 = FitsDB.goFC.Execute(vSQL)
                If Not rs2.EOF Then
                    sPrice1 = rs2("Price1") & ""
                    If sPrice1 = "0.01" Then sPrice1 = "NA"
                Else
                    sPrice1 = "NA"
                End If
                ' Example: Price1 50 and SumQty 3 give an amount of 150. This is added to the type
                ' subtotal and to the grand total.
                iAmt = ValFS(sPrice1) * iQty
                vSumCnt = vSumCnt + iQty
                vSumAmt = vSumAmt + iAmt
                vSumSumAmt = vSumSumAmt + iAmt
                sLine = sItemName & "#"
                sLine = sLine & sPrice1 & "#"
                sLine = sLine & iQty & "#"
                sLine = sLine & FormatFS(iAmt, gAmtFmt)
                ' Items with zero quantity still go through the totals, but no line is printed for
                ' them.
                If iQty = 0 Then
                Else
                    .AddTable(sFmt, sHeader, sLine, , , True)
                    frm.AddFGLine(sLine)
                End If
                rb.MoveNext()
            Loop

            ' The last group is never closed by a type change inside the loop, so its subtotal is
            ' written here.
            sLine = _T("類別") & ": " & vTypeName & _T("#合計#") & vSumCnt & "#" & FormatFS(ValFS(vSumAmt), gAmtFmt)
            frm.AddFGLine(sLine)
            .AddTable(sFmt, , sLine)
            .Paragraph = ""
            '*** Add 101.04.13:總計改到下面, 以免跟銷貨淨額混淆 ***
            .Paragraph = _T(" [轉出金額合計:") & FormatFS(vSumSumAmt, gAmtFmt) & "] "
            ' The grand total is kept below the type subtotals so it is not confused with net
            ' sales.
            sLine = " [轉出金額合計:" & FormatFS(vSumSumAmt, gAmtFmt) & "]"
            frm.AddFGLine(sLine)

            ' Columns are set back to one before EndDoc closes the document for preview.
            .Columns = 1
            .EndDoc()
        End With

        Me.Cursor = Cursors.Default
        ' The preview opens modally, and the cursor is restored before it opens.
        frm.ShowDialog()
' Both the normal path and the error path end here. Resume Next makes sure the cursor reset cannot
' raise a second error.
Ending:
        On Error Resume Next
        Me.Cursor = Cursors.Default
        Exit Sub

MyErrHand:
        ' After ErrorProc reports the error under this handler's name, control goes to Ending so
        ' the cursor is restored.
        ErrorProc("cmdProdOutByMenuType_Click")
        GoTo Ending
        Resume Next
    End Sub

End Class
