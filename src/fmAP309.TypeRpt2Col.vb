' Builds a two-column sales summary for the date range in txtDateB/txtDateE, grouped by item type,
' and shows it in a frmVSPBlank preview. Each order line is summed per type, item name and price
' variant by one SQL query. For each row, MENUTYPE and MENUITEM are looked up to get the type name
' and list price. Rows stream into VSPrinter tables with a subtotal at each type break and a grand
' total at the end. Every printed line is also passed to aFrm.AddFGLine with the same
' '#'-separated text, so the two outputs stay in step.
Partial Public Class fmAP309
    Inherits System.Windows.Forms.Form

    Private Sub cmdTypeRpt_2Col_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdTypeRpt_2Col.Click
        On Error GoTo ErrHandler
        Dim vOldItemType, vOldTypeName, vOldPrice1Cap, vOldPrice2Cap, vOldPrice3Cap, vItemName, vPriceType, vPriceCap As Object
        Dim vItemType, vQty, vAmt As Object
        Dim vPrice As Object
        Dim vRs, vRsTmp As FitsRS
        Dim vSumAllAmt As Object
        Dim vSumAmt, vSumQty As Decimal
        Dim vPrinter As String
        Dim vTmp As Object

        Dim plcHDR, plcDET As Object
        Dim vDateE, vDQuot, vDateB As Object
        '====== Coding=Here ================================
        vDateB = txtDateB.Text : vDateE = txtDateE.Text
        vDQuot = bmBase.CVDate(vDateB)
        ' The wait cursor is set here; both the normal path and ErrorExit reset it, so an error
        ' does not leave it stuck.
        Me.Cursor = Cursors.WaitCursor : bmBase.DoEvents()
        Dim aFrm As frmVSPBlank = New frmVSPBlank
        ' The printer is chosen in two steps: first the saved AP7/KP/CPrinter setting, then
        ' txtPrinter if it is filled in. Either is applied only when installed, so a missing
        ' printer keeps the form's default device.
        vPrinter = GetSetting("AP7", "KP", "CPrinter", "")
        If vPrinter <> "" Then
            If aFrm.IsPrinterInstalled(vPrinter) Then
                aFrm.vsp.Device = vPrinter
            End If
        End If
        If txtPrinter.Text <> "" Then
            vPrinter = txtPrinter.Text
            If aFrm.IsPrinterInstalled(vPrinter) Then
                aFrm.vsp.Device = vPrinter
            End If
        End If

        With aFrm
            .fvHeader = bmBase._T("2欄式銷售統計表", "") & bmBase.FormatFS(vDateB, "yyyyMMdd") & "-" & bmBase.FormatFS(vDateE, "yyyyMMdd") & "_" & gStoreID
            aFrm.fvProgID = App.EXEName & "_2Col"
            ' ResetPage runs before StartDoc so the header and program ID set above belong to the
            ' new document.
            .ResetPage(10, "")
            With .vsp
                .MarginLeft = 500
                .MarginRight = 500
                .StartDoc()
                ' With this separator, '#' splits cells and ';' ends a row, so every '#' in the
                ' row strings below starts a new column.
                .TableSep = "#;"
                ' Wide pages get two newspaper columns and wider cells, 2500/550/570/900 twips.
                ' Narrow pages use one column and 2000/550/550/750. In both formats, '>'
                ' right-aligns the price, quantity and amount cells.
                If .PageWidth > 5000 Then
                    .Columns = 2
                    .FontSize = 11
                    .FontBold = True
                    .TextAlign = VSPrinter8Lib.TextAlignSettings.taLeftTop
                    .Paragraph = _T("店名", "") & ": " & gStoreID
                    vTmp = _T("店名", "") & ": " & gStoreID
                    aFrm.AddFGLine(vTmp)

                    .Paragraph = _T("期間", "") & ": " & vDateB & "-" & vDateE
                    vTmp = _T("期間", "") & ": " & vDateB & "-" & vDateE
                    aFrm.AddFGLine(vTmp)

                    .FontSize = 10
                    .FontBold = False
                    plcHDR = "2500#>550#>570#>900;" : plcDET = _T("品  項#原價#數量#金額;", "")
                Else
                    .FontSize = 10
                    .FontBold = True
                    .Paragraph = bmBase._T("2欄式銷售統計表", "")
                    aFrm.AddFGLine(bmBase._T("2欄式銷售統計表", ""))
                    .Paragraph = _T("店名", "") & ": " & gStoreID
                    aFrm.AddFGLine(_T("店名", "") & ": " & gStoreID)
                    .Paragraph = _T("期間", "") & ": " & vDateB
                    .Paragraph = "       - " & vDateE
                    aFrm.AddFGLine(_T("期間", "") & ": " & vDateB & " - " & vDateE)

                    .FontSize = 9
                    .FontBold = False : .Columns = 1
                    plcHDR = "2000#>550#>550#>750;" : plcDET = _T("品  項#原價#數量#金額;", "")
                    .TextAlign = VSPrinter8Lib.TextAlignSettings.taJustMiddle

                End If
                .Paragraph = _T(" (本表不含預收/抵扣及支出項)", "")
                vTmp = _T(" (本表不含預收/抵扣及支出項)", "")
                aFrm.AddFGLine(vTmp)

                ' vSumAllAmt is never reset, so it is the grand total over all types. vSumQty and
                ' vSumAmt hold only the current type and are cleared at each type break.
                vSumAllAmt = 0
                vSumQty = 0 : vSumAmt = 0
                bmADODB.vSQL = "Select i.TypeNo, mi.ItemNo, i.ItemName, i.PriceType, i.PriceCap, Sum(Qty) as SumQty, Sum(Amt) as SumAmt"
                bmADODB.vSQL = bmADODB.vSQL & " From ORDERI i Left Join MenuItem mi "
                ' The left join keeps order lines that have no matching menu item; their ItemNo is
                ' null and sorts within the type.
                bmADODB.vSQL = bmADODB.vSQL & "   ON (i.TypeNo = mi.TypeNo and i.ItemName = mi.ItemName ) "
                bmADODB.vSQL = bmADODB.vSQL & " where i.OrderDate >= " & goFC.QuotDate(vDateB)
                bmADODB.vSQL = bmADODB.vSQL & "   AND i.OrderDate <= " & goFC.QuotDate(vDateE)
                bmADODB.vSQL = bmADODB.vSQL & "   AND ( i.RefKPType is NULL or i.RefKPType <> 'NI' )"
                bmADODB.vSQL = bmADODB.vSQL & "   AND i.ItemType <> 'NI' "
                ' When checked, only lines with a positive price and a non-zero amount count.
                ' Otherwise zero-priced lines are included too.
                If chkAmtNo0.Checked Then
                    bmADODB.vSQL = bmADODB.vSQL & "   AND i.Price > 0 And i.Amt <> 0 "
                Else
                    bmADODB.vSQL = bmADODB.vSQL & "   AND i.Price >= 0 "
                End If
                ' The grouping includes ItemNo, and the sort repeats the grouping. So rows come
                ' out by type, then menu item number, which the type-break logic below relies on.
                bmADODB.vSQL = bmADODB.vSQL & " GROUP By i.TypeNo, mi.ItemNo, i.ItemName, i.PriceType, i.PriceCap"
                bmADODB.vSQL = bmADODB.vSQL & " Order BY i.TypeNo, mi.ItemNo, i.ItemName, i.PriceType, i.PriceCap"
                vRs = goFC.Execute(bmADODB.vSQL, 0)
                Do Until vRs.EOF
                    vItemType = vRs("TypeNo") & ""
                    ' Type break example: for TypeNo rows 1,1,2, the first row of type 2 prints
                    ' type 1's subtotal, resets the sums and loads type 2's captions. The first
                    ' row of the whole report skips the subtotal because no type is open yet.
                    If vItemType <> vOldItemType Then
                        If vOldItemType <> "" Then
                            vTmp = _T("類別", "") & ": " & vOldTypeName & _T("#合計#", "") & vSumQty & "#" & FormatFS(vSumAmt, gAmtFmt)
                            .AddTable(plcHDR, "", vTmp)
                            aFrm.AddFGLine(vTmp)
                            .Paragraph = ""
                        End If

                        vSumQty = 0 : vSumAmt = 0
                        bmADODB.vSQL = "Select * FROM MENUTYPE"
                        bmADODB.vSQL = bmADODB.vSQL & " WHERE TypeNo = " & ValFS(vItemType)
                        vRsTmp = goFC.Execute(bmADODB.vSQL, 0)
                        ' If the type is no longer in MENUTYPE, a placeholder name is shown and
                        ' the captions are blanked, so the 'D' price match below falls through to
                        ' Price1.
                        If vRsTmp.EOF Then
                            vOldTypeName = _T("(取消)", "")
                            vOldPrice2Cap = ""
                            vOldPrice3Cap = ""
                            vOldPrice1Cap = ""
                        Else
                            vOldTypeName = vRsTmp("TypeName") & ""
                            vOldPrice1Cap = vRsTmp("Price1Cap") & ""
                            vOldPrice2Cap = vRsTmp("Price2Cap") & ""
                            vOldPrice3Cap = vRsTmp("Price3Cap") & ""
                        End If
                        plcDET = _T("品項名稱#原價#數量#銷售額;", "")
                        .AddTable(plcHDR, "", plcDET)
                        aFrm.AddFGLine(plcDET)
                        vOldItemType = vItemType
                    End If

                    vItemName = vRs("ItemName") & ""
                    vPriceType = vRs("PriceType") & ""
                    vPriceCap = vRs("PriceCap") & ""
                    ' SumQty and SumAmt are converted with ValFS, so a null sum counts as zero in
                    ' the totals.
                    vQty = ValFS(vRs("SumQty") & "") : vAmt = ValFS(vRs("SumAmt") & "")
                    vSumAllAmt = vSumAllAmt + vAmt
                    vSumQty = vSumQty + vQty : vSumAmt = vSumAmt + vAmt

                    bmADODB.vSQL = "Select * From MENUITEM WHERE ItemName = " & QuotStr(vItemName, False)
                    bmADODB.vSQL = bmADODB.vSQL & " AND TypeNo  = " & ValFS(vItemType)
                    vRsTmp = goFC.Execute(bmADODB.vSQL, 0)
                    If Not vRsTmp.EOF Then
                        ' PriceType chooses which list price to show. For 'D', the caption text
                        ' decides: PriceCap "Large cup" containing Price3Cap "Large" gives price3.
                        ' Price3Cap is tested before Price2Cap, so price3 wins when both captions
                        ' match. Any other type shows an empty price.
                        Select Case vPriceType
                            Case "2"
                                vPrice = vRsTmp("price2") & ""
                            Case "3"
                                vPrice = vRsTmp("price3") & ""
                            Case "1"
                                vPrice = vRsTmp("Price1") & ""
                            Case "D"
                                If vOldPrice3Cap <> "" And InStr(1, vPriceCap, vOldPrice3Cap) > 0 Then
                                    vPrice = vRsTmp("price3") & ""
                                ElseIf vOldPrice2Cap <> "" And InStr(1, vPriceCap, vOldPrice2Cap) > 0 Then
                                    vPrice = vRsTmp("price2") & ""
                                Else
                                    vPrice = vRsTmp("Price1") & ""
                                End If
                            Case Else
                                vPrice = ""
                        End Select
                        ' A list price of exactly "0.01", or no MENUITEM row, is shown as "NA";
                        ' the amounts still come from the order lines.
                        If vPrice = "0.01" Then vPrice = "NA"
                    Else
                        vPrice = "NA"
                    End If

                    If vPriceCap = "" Then
                        vTmp = vItemName & "#"
                    Else
                        vTmp = vItemName & "-" & vPriceCap & "#"
                    End If
                    vTmp = vTmp & vPrice & "#"
                    vTmp = vTmp & vQty & "#" & FormatFS(vAmt, gAmtFmt)
                    ' plcDET is passed as the table header, and the final True argument is passed
                    ' to AddTable with it.
                    .AddTable(plcHDR, plcDET, vTmp, " ", " ", True)
                    aFrm.AddFGLine(vTmp)

                    vRs.MoveNext()
                Loop

                ' The last type's subtotal is printed after the loop because no further type break
                ' triggers it. With no rows, this still prints one subtotal line with an empty
                ' type name and zero totals.
                vTmp = _T("類別", "") & ": " & vOldTypeName & _T("#合計#", "") & vSumQty & "#" & FormatFS(vSumAmt, gAmtFmt)
                aFrm.AddFGLine(vTmp)
                .AddTable(plcHDR, "", vTmp)
                .Paragraph = ""
                .Paragraph = " [" & bmBase._T("銷售金額合計", "") & ":" & FormatFS(vSumAllAmt, gAmtFmt) & "] "
                .Paragraph = bmBase._T(" -(不含預收/抵扣及支出項)- ", "")
                vTmp = " [" & bmBase._T("銷售金額合計", "") & ":" & FormatFS(vSumAllAmt, gAmtFmt) & "] " & "-(" & bmBase._T("不含預收/抵扣及支出項", "") & ")"
                aFrm.AddFGLine(vTmp)
                ' Columns is set back to 1 before EndDoc so the document ends in single-column
                ' layout.
                .Columns = 1
                .EndDoc()
            End With
        End With
        Me.Cursor = Cursors.Default
        ' The cursor is restored before the modal preview opens, so it is not a wait cursor while
        ' the user reads the report.
        aFrm.ShowDialog()

ErrorExit:
        On Error Resume Next
        Me.Cursor = Cursors.Default
        Exit Sub
ErrHandler:
        ' ErrorProc reports the error under this handler's name, then Resume ErrorExit restores
        ' the cursor and leaves the handler without showing the preview.
        bmBase.ErrorProc("cmdTypeRpt_2Col_Click")
        Resume ErrorExit
        Resume Next
    End Sub

    '-- Exit this program
    Private Sub cmdExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdExit.Click
        End
    End Sub
End Class
