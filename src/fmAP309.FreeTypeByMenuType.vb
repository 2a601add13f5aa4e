' Builds and previews a free-tasting report for a date range, grouped by menu category. One click
' handler queries order lines that carry a price but no charged amount. It walks the rows in
' category order and prices each item from the menu. It prints a subtotal whenever the category
' changes and a grand total at the end. Every printed line is also passed to AddFGLine on the same
' preview form.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports ADODB
Partial Public Class fmAP309
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The report dates are read from txtDateB and txtDateE as typed and are used unchanged in both
    ''' the heading and the SQL.
    ''' </summary>
    Private Sub cmdFreeTypeByMenuType_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdFreeTypeByMenuType.Click
        On Error GoTo ErrHandler
        Dim frmVSPBlank1 As frmVSPBlank
        Dim rsT As FitsRS
        Dim rs As FitsRS
        Dim objPrinter As Object
        Dim tmpStr As Object
        Dim tmpTotAmt As Object
        Dim tmpTypeAmt As Object
        Dim tmpTypeQty As Object
        Dim tmpWidth As Object
        Dim tmpTitle As Object
        Dim Price1Cap As Object
        Dim Price2Cap As Object
        Dim Price3Cap As Object
        Dim Price1 As Object
        Dim curStr As Object
        Dim tmpTypeNo As Object
        Dim tmpItemName As Object
        Dim tmpQty As Object
        Dim tmpAmt As Object
        Dim TypeName As Object
        Dim vDateB As Object = txtDateB.Text
        Dim vDateE As Object = txtDateE.Text
        Dim tmpDate As Object = CVDate(vDateB)

        ' DoEvents gives the form a chance to repaint so the wait cursor shows before the queries
        ' start.
        Cursor = System.Windows.Forms.Cursors.WaitCursor
        DoEvents()

        frmVSPBlank1 = New frmVSPBlank
        ' The printer last saved under the AP7/KP/CPrinter setting is tried first; a non-empty
        ' txtPrinter then overrides it. Each is applied only if IsPrinterInstalled accepts it, so
        ' otherwise the preview keeps its default device.
        objPrinter = GetSetting("AP7", "KP", "CPrinter", "") ' 開啟最後一次 使用的印表機
        If objPrinter <> "" Then
            If frmVSPBlank1.IsPrinterInstalled(objPrinter) Then
                frmVSPBlank1.vsp.Device = objPrinter
            End If
        End If
        If txtPrinter.Text <> "" Then
            objPrinter = txtPrinter.Text
            If frmVSPBlank1.IsPrinterInstalled(objPrinter) Then
                frmVSPBlank1.vsp.Device = objPrinter
            End If
        End If

        '-- 設定印表開頭
        frmVSPBlank1.fvHeader = _T("類別試吃統計表", "")
        frmVSPBlank1.fvProgID = App.EXEName & "_FreeT"
        frmVSPBlank1.ResetPage(10, "")

        With frmVSPBlank1.vsp
            .MarginLeft = 500
            .MarginRight = 500
            .StartDoc()
            ' Table strings below use '#' between cells and ';' to end a row, matching tmpWidth
            ' and tmpTitle.
            .TableSep = "#;"
            ' Pages wider than 5000 get a two-column layout with wider table cells and larger
            ' fonts; narrower pages fall back to a single compact column.
            If .PageWidth > 5000 Then
                .Columns = 2
                .FontSize = 11
                .FontBold = True
                .TextAlign = VSPrinter8Lib.TextAlignSettings.taLeftTop
                .Paragraph = _T("    類別試吃統計表", "")
                .Paragraph = _T("店名", "") & ": " & gStoreID
                tmpStr = _T("店名", "") & ": " & gStoreID
                frmVSPBlank1.AddFGLine(tmpStr)
                .Paragraph = _T("期間", "") & ": " & vDateB & "-" & vDateE
                tmpStr = _T("期間", "") & ": " & vDateB & "-" & vDateE
                frmVSPBlank1.AddFGLine(tmpStr)
                .FontSize = 10
                .FontBold = False
                tmpWidth = "2500#>550#>570#>900;"
                tmpTitle = _T("品  項#單價#數量#金額;", "")
                frmVSPBlank1.AddFGLine(tmpTitle)
            Else
                .FontSize = 10
                .FontBold = True
                .Paragraph = _T("類別試吃統計表", "")
                .Paragraph = _T("店名", "") & ": " & gStoreID
                .Paragraph = _T("期間", "") & ": " & vDateB
                .Paragraph = "       - " & vDateE
                .FontSize = 9
                .FontBold = False
                .Columns = 1
                tmpWidth = "2000#>550#>550#>750;"
                tmpTitle = _T("品  項#單價#數量#金額;", "")
                frmVSPBlank1.AddFGLine(tmpTitle)
                .TextAlign = VSPrinter8Lib.TextAlignSettings.taRightMiddle
            End If

            ' Grand total across every category, reset once per report run.
            tmpTotAmt = 0

            ' The left join supplies ItemNo only for ordering, so lines with no matching menu item
            ' are still counted.
            vSQL = "Select i.TypeNo, mi.ItemNo, i.ItemName, Sum(Qty) as SumQty, Sum(Amt) as SumAmt"
            vSQL = vSQL & " From ORDERI i Left Join MenuItem mi "
            vSQL = vSQL & "   ON (i.TypeNo = mi.TypeNo and i.ItemName = mi.ItemName ) "
            vSQL = vSQL & " where i.OrderDate >= " & goFC.QuotDate(vDateB)
            vSQL = vSQL & "   AND i.OrderDate <= " & goFC.QuotDate(vDateE)
            vSQL = vSQL & "   AND ( i.RefKPType is NULL or i.RefKPType <> 'NI' )"
            vSQL = vSQL & "   AND i.ItemType <> 'NI' "
            ' Lines with a positive price but zero amount are the free lines this report counts.
            vSQL = vSQL & "   AND i.Price > 0 And i.Amt = 0 "
            vSQL = vSQL & "   AND i.DelMark in ( 'T' , 't' ) "
            ' Ordering by TypeNo first keeps each category's rows together, which the
            ' category-change check in the loop depends on.
            vSQL = vSQL & " GROUP By i.TypeNo, mi.ItemNo, i.ItemName"
            vSQL = vSQL & " Order BY i.TypeNo, mi.ItemNo, i.ItemName"
            rs = goFC.Execute(vSQL, 0)

            Do While Not rs.EOF
                curStr = rs!TypeNo & ""
                ' On the first row tmpTypeNo is still unset, so this opens the first category
                ' without printing an empty subtotal.
                If curStr <> tmpTypeNo Then
                    ' Closes the previous category by printing its subtotal before the new
                    ' category header.
                    If tmpTypeNo <> "" Then
                        tmpStr = _T("類別", "") & ": " & TypeName & _T("#合計#", "") & tmpTypeQty & "#" & FormatFS(tmpTypeAmt, gAmtFmt)
                        .AddTable(tmpWidth, "", tmpStr)
                        frmVSPBlank1.AddFGLine(tmpStr)
                        .Paragraph = ""
                    End If
                    ' Category quantity (tmpTypeQty) and amount (tmpTypeAmt) restart per category;
                    ' tmpTotAmt runs over the whole report.
                    tmpTypeQty = 0
                    tmpTypeAmt = 0
                    ' Looks up the category name; a TypeNo missing from MENUTYPE is labelled with
                    ' the cancelled caption and blank price captions.
                    vSQL = "Select * FROM MENUTYPE"
                    vSQL = vSQL & " WHERE TypeNo = " & ValFS(curStr)
                    rsT = goFC.Execute(vSQL, 0)
                    If rsT.EOF Then
                        TypeName = _T("(取消)", "")
                        Price2Cap = ""
                        Price3Cap = ""
                        Price1Cap = ""
                    Else
                        TypeName = rsT!TypeName & ""
                        Price1Cap = rsT!Price1Cap & ""
                        Price2Cap = rsT!Price2Cap & ""
                        Price3Cap = rsT!Price3Cap & ""
                    End If
                    tmpTitle = _T("品項名稱#單價#", "") & _T("數量#銷售額;", "")
                    .AddTable(tmpWidth, "", tmpTitle)
                    frmVSPBlank1.AddFGLine(tmpTitle)
                    tmpTypeNo = curStr
                End If

                tmpItemName = rs!ItemName & ""
                tmpQty = ValFS(rs!SumQty & "")
                ' The item's price is read from MENUITEM, matched by name and category, because
                ' the order line's own amount is zero.
                vSQL = "Select * From MENUITEM WHERE ItemName = " & QuotStr(tmpItemName, False)
                vSQL = vSQL & " AND TypeNo  = " & ValFS(curStr)
                rsT = goFC.Execute(vSQL, 0)
                If Not rsT.EOF Then
                    Price1 = rsT!Price1 & ""
                    If Price1 = "0.01" Then
                        Price1 = "NA"
                    End If
                Else
                    Price1 = "NA"
                End If
                ' The amount is derived from the menu price rather than the stored amount; for
                ' example, Price1 "50" with SumQty 3 gives 150. The result is added to the
                ' category and grand totals.
                tmpAmt = ValFS(Price1) * tmpQty
                tmpTypeQty = tmpTypeQty + tmpQty
                tmpTypeAmt = tmpTypeAmt + tmpAmt
                tmpTotAmt = tmpTotAmt + tmpAmt
                tmpStr = tmpItemName & "#"
                tmpStr = tmpStr & Price1 & "#"
                tmpStr = tmpStr & tmpQty & "#" & FormatFS(tmpAmt, gAmtFmt)
                .AddTable(tmpWidth, tmpTitle, tmpStr, "", "", True)
                frmVSPBlank1.AddFGLine(tmpStr)
                rs.MoveNext()
            Loop
            ' The last category never meets a change of TypeNo inside the loop, so its subtotal is
            ' printed here; no rows means no subtotal.
            If tmpTypeNo <> "" Then
                tmpStr = _T("類別", "") & ": " & TypeName & _T("#合計#", "") & tmpTypeQty & "#" & FormatFS(ValFS(tmpTypeAmt), gAmtFmt)
                frmVSPBlank1.AddFGLine(tmpStr)
                .AddTable(tmpWidth, "", tmpStr)
            End If
            .Paragraph = ""
            ' Grand total line, printed even when the query returned no rows, in which case it
            ' shows zero.
            .Paragraph = _T(" [試吃金額合計:", "") & FormatFS(tmpTotAmt, gAmtFmt) & "] "
            tmpStr = _T(" [試吃金額合計:", "") & FormatFS(tmpTotAmt, gAmtFmt) & "]"
            frmVSPBlank1.AddFGLine(tmpStr)
            ' Columns is reset to one before EndDoc so the setting does not carry over from the
            ' two-column layout.
            .Columns = 1
            .EndDoc()
        End With

        Cursor = System.Windows.Forms.Cursors.Default
        ' The preview is shown modally, so disposal at ExitSub runs only after the user closes it.
        frmVSPBlank1.ShowDialog()

ExitSub:
        ' Resume Next lets cleanup continue even if the preview form was never created.
        On Error Resume Next
        Cursor = System.Windows.Forms.Cursors.Default
        frmVSPBlank1.Dispose()
        Exit Sub
ErrHandler:
        ' ErrorProc receives the handler name, then control jumps to ExitSub so the cursor is
        ' restored and the form disposed.
        ErrorProc("cmdFreeTypeByMenuType_Click")
        Resume ExitSub
        Resume Next
    End Sub

End Class
