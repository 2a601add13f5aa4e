' Builds a print preview that summarises order lines in a date range having a positive price but
' zero amount, grouped first by Remark and then by item name and price cap. An outer query totals
' quantity and quantity-times-price per Remark, and for each Remark an inner query breaks that
' total down per item. Every printed line goes both to the vsp document and, through AddFGLine, to
' the page's own line list. Printer selection, StartDoc, the header, the per-Remark blocks and
' EndDoc run in that order before ShowDialog displays the result, and errors route through
' ErrorProc to a shared cleanup.
Partial Public Class fmAP309
    Inherits System.Windows.Forms.Form

#Region " 招待明細／分項彙總表 "

    Private Sub cmdFreeTypeSum_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdFreeTypeSum.Click
        On Error GoTo ErrHand

        Dim vPage As frmVSPBlank, rs1 As FitsRS, rs2 As FitsRS

        vPage = New frmVSPBlank
        vPage.fvHeader = _T("招待分項彙總表(8cm)", "")
        'Printer Setup  Default Printer
        Dim vPrint As Object

        ' The saved printer setting is applied first, then a non-empty txtPrinter name overrides
        ' it. Each name is used only if IsPrinterInstalled confirms it; otherwise the current
        ' device stays.
        vPrint = GetSetting("AP7", "KP", "CPrinter", "")
        If vPrint <> "" Then
            If vPage.IsPrinterInstalled(vPrint) = True Then
                vPage.vsp.Device = vPrint
            End If
        End If

        If txtPrinter.Text <> "" Then
            vPrint = txtPrinter.Text
            If vPage.IsPrinterInstalled(vPrint) = True Then
                vPage.vsp.Device = vPrint
            End If
        End If

        Me.Cursor = Cursors.WaitCursor
        vPage.ResetPage(10, "")
        vPage.vsp.Preview = True

        Dim vQDb As Object = txtDateB.Text
        Dim vQDe As Object = txtDateE.Text
        Dim vRemark As Object, vSumAmt As Object, vTotQty As Object
        Dim vTQty As Object, vTAmt As Object, vPMsg As Object
        Dim vColTitle As Object, vColWidth As Object
        Dim vItemName As Object, vPriceCap As Object

        ' Amount is computed as Qty * Price because Amt is zero on every row the filter keeps.
        vSQL = "select  Remark , sum(Qty) as SumQty , sum(qty * price) as SumAmt from orderi "
        vSQL = vSQL & " where OrderDate >= " & goFC.QuotDate(vQDb)
        vSQL = vSQL & " AND OrderDate <= " & goFC.QuotDate(vQDe)
        vSQL = vSQL & " And ( Price > 0 And Amt = 0 ) "
        ' Only this outer query drops zero-quantity lines.
        vSQL = vSQL & " And Qty <> 0 "
        vSQL = vSQL & " Group by Remark"
        rs1 = goFC.Execute(vSQL, 0)

        With vPage.vsp
            .MarginLeft = 300
            .MarginRight = 300
            .LineSpacing = 110
            .PhysicalPage = False
            'Print Pre...
            .StartDoc()

            '設定 Table Sep.
            .TableSep = "#;"

            If .PageWidth > 5000 Then
                .Columns = 2
            End If

            '====印表頭====
            .FontSize = 12
            .FontBold = True
            .TextAlign = VSPrinter8Lib.TextAlignSettings.taRightBottom
            vPMsg = _T("招待分項彙總表", "")
            .Paragraph = vPMsg  '使用 parapgrap method , 來印出內容
            .CurrentY = .CurrentY + 150 '多空一行(每行 75 個 TWIP)
            vPage.AddFGLine(vPMsg)

            '=列出統計期間==
            .FontSize = 9
            .FontBold = False
            vPMsg = _T("統計期間", "") & ": " & vQDb & " - " & vQDe
            .Paragraph = vPMsg  '使用 parapgrap method , 來印出內容
            .CurrentY = .CurrentY + 100 '多空一行(每行 75 個 TWIP)
            vPage.AddFGLine(vPMsg)

            .TextAlign = VSPrinter8Lib.TextAlignSettings.taRightBottom
            .TableBorder = VSPrinter8Lib.TableBorderSettings.tbAll
            .LineSpacing = 125
            .FontSize = 9
            ' Format string: "<" left-aligns and ">" right-aligns, with widths 2100, 700 and 1000
            ' twips. "#" separates cells and ";" ends a row, matching TableSep.
            vColWidth = "<2100#>700#>1000;"
            vColTitle = _T("項目名稱#數量#金額;", "")

            vTotQty = 0
            Do Until rs1.EOF
                vRemark = rs1("Remark") & ""
                ' Set again from each Remark's group row, so the 0 above only stands if no group
                ' is read.
                vTotQty = ValFS(rs1("SumQty") & "")
                vSumAmt = ValFS(rs1("SumAmt") & "")

                vSQL = "Select ItemName , PriceCap , sum(Qty) as TQty , sum(Qty * Price) as TAmt from OrderI "
                vSQL = vSQL & " where OrderDate >= " & goFC.QuotDate(vQDb)
                vSQL = vSQL & " AND OrderDate <= " & goFC.QuotDate(vQDe)
                vSQL = vSQL & " And Price > 0 And Amt = 0  "
                ' Restricting to the current Remark ties the item breakdown to the outer group
                ' being printed.
                vSQL = vSQL & " And Remark = " & QuotStr(vRemark, False)
                vSQL = vSQL & " Group by ItemName , PriceCap"
                vSQL = vSQL & " Order by ItemName , PriceCap"
                rs2 = goFC.Execute(vSQL, 0)

                ' With no item rows, the Remark and its totals print on one left-aligned line
                ' instead of a table.
                If rs2.EOF Then
                    .TextAlign = VSPrinter8Lib.TextAlignSettings.taLeftBottom
                    .CurrentY = .CurrentY + 200  '空一行

                    vPMsg = vRemark & _T("  總數量:", "") & vTotQty _
                             & _T("  總金額:", "") & FormatFS(vSumAmt, gAmtFmt)
                    .Paragraph = vPMsg  '使用 parapgrap method , 來印出內容
                    vPage.AddFGLine(vPMsg)

                    vPMsg = ""
                    .Paragraph = vPMsg  '使用 parapgrap method , 來印出內容
                    vPage.AddFGLine(vPMsg)

                    .TextAlign = VSPrinter8Lib.TextAlignSettings.taRightBottom
                Else
                    .TextAlign = VSPrinter8Lib.TextAlignSettings.taLeftBottom
                    vPMsg = _T("類別", "") & ":" & vRemark
                    .Paragraph = vPMsg  '使用 parapgrap method , 來印出內容
                    vPage.AddFGLine(vPMsg)

                    .TextAlign = VSPrinter8Lib.TextAlignSettings.taRightBottom
                    .CurrentY = .CurrentY + 50

                    .AddTable(vColWidth, "", vColTitle)
                    vPage.AddFGLine(vColTitle)

                    Do Until rs2.EOF
                        vItemName = rs2("ItemName") & ""
                        vTAmt = ValFS(rs2("TAmt") & "")
                        vTQty = ValFS(rs2("TQty") & "")
                        vPriceCap = rs2("PriceCap") & ""    'Group Price Capacity

                        vPMsg = ""
                        ' Example: ItemName "Tea" with PriceCap "L" becomes "Tea-L". With quantity
                        ' 3 and amount 150 the row is "Tea-L#3#150;". Item amounts stay
                        ' unformatted, while the Remark total uses gAmtFmt.
                        If vPriceCap <> "" Then
                            vPMsg = vPMsg & vItemName & "-" & vPriceCap & "#"
                        Else
                            vPMsg = vPMsg & vItemName & "#"
                        End If
                        vPMsg = vPMsg & vTQty & "#" & vTAmt & ";"
                        ' Each row is added as its own table with the same format string, so its
                        ' cells line up under the header added at 127.
                        .AddTable(vColWidth, vColTitle, vPMsg, "", "", True)
                        vPage.AddFGLine(vPMsg)
                        rs2.MoveNext()
                    Loop

                    vPMsg = ""
                    ' The closing row shows the Remark in brackets with the outer query's totals
                    ' rather than a sum of the item rows.
                    vPMsg = vPMsg & "  [" & vRemark & "]" & "#"
                    vPMsg = vPMsg & vTotQty & "#" & FormatFS(vSumAmt, gAmtFmt) & ";"
                    .AddTable(vColWidth, vColTitle, vPMsg, "", "", True)
                    vPage.AddFGLine(vPMsg)

                    vPMsg = ""
                    .Paragraph = vPMsg  '使用 parapgrap method , 來印出內容
                    vPage.AddFGLine(vPMsg)

                    .TextAlign = VSPrinter8Lib.TextAlignSettings.taRightBottom
                End If
                rs1.MoveNext()
            Loop

            .Columns = 1
            .EndDoc()
        End With
        Me.Cursor = Cursors.Default
        ' ShowDialog blocks until the preview closes. Execution then falls into ExitSub, which
        ' disposes the page.
        vPage.ShowDialog()

ExitSub:
        ' Cleanup is shared by the normal and error paths. Resume Next keeps a failure here from
        ' jumping back into ErrHand.
        On Error Resume Next
        Me.Cursor = Cursors.Default
        vPage.Dispose()
        Exit Sub

ErrHand:
        ErrorProc("cmdFreeTypeSum_Click")
        GoTo ExitSub
        Resume Next

    End Sub

#End Region
End Class
