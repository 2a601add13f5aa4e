' Builds and previews a report that sums quantities taken in over a date range for each item,
' grouped by menu type, with per-type subtotals and a grand total. The click handler reads the
' date range, picks a printer and chooses a layout from the page width. It then walks one grouped
' query ordered by type, looking up the type name and each item's price in separate queries as it
' goes. Each printed row goes both to the vsp document via AddTable or Paragraph and to
' frm.AddFGLine, so the two outputs stay in step. Any error is passed to ErrorProc, then the
' cursor is restored and the form disposed.
Partial Public Class fmAP309
    Inherits System.Windows.Forms.Form

    Private Sub cmdProdInByMenuType_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdProdInByMenuType.Click
        On Error GoTo Err_Renamed

        Dim oRs, oRs2 As FitsRS
        Dim sFmt, sHeader As Object, sLastTypeNo As Object, sTypeNo As Object, sTypeName As Object
        Dim vDateB, vDateE, VD As Object, vQty As Object, sItemName As Object
        Dim nPrice As Object, Price1Cap As Object, Price2Cap As Object, Price3Cap As Object
        Dim vAmt, vSubAmt, vTotAmt As Object, vSubQty As Object

        vDateB = txtDateB.Text
        vDateE = txtDateE.Text
        ' CVDate fails on unparsable text, which jumps to the error handler before any form setup
        ' is done.
        VD = CVDate(vDateB)

        Me.Cursor = Cursors.WaitCursor : DoEvents()

        Dim frm As New frmVSPBlank
        Dim sPrinter As Object
        Dim sLine As Object
        ' The saved printer is applied first, and a non-empty txtPrinter then overrides it, but
        ' only if that printer is installed.
        sPrinter = GetSetting("AP7", "KP", "CPrinter", "")
        If sPrinter <> "" Then
            If frm.IsPrinterInstalled(sPrinter) Then
                frm.vsp.Device = sPrinter
            End If
        End If
        If txtPrinter.Text <> "" Then
            sPrinter = txtPrinter.Text
            If frm.IsPrinterInstalled(sPrinter) Then
                frm.vsp.Device = sPrinter
            End If
        End If

        ' Basic Page Setting
        frm.fvHeader = _T("類別轉入統計表")
        frm.fvProgID = App.EXEName & "_ProdInByMenuType"
        frm.ResetPage(10)

        With frm.vsp
            .MarginLeft = 500
            .MarginRight = 500

            .StartDoc()
            .TableSep = "#;"

            ' Wide pages get two columns and the wider column format (2500+550+570+900 = 4520).
            ' Narrow pages get one column with 2000+550+550+750 = 3850.
            If .PageWidth > 5000 Then
                .Columns = 2
                .FontSize = 11

                .FontBold = True
                .TextAlign = VSPrinter8Lib.TextAlignSettings.taLeftTop
                .Paragraph = _T("    類別轉入統計表")
                .Paragraph = _T("店名") & ": " & gStoreID
                sLine = _T("店名") & ": " & gStoreID
                frm.AddFGLine(sLine)
                .Paragraph = _T("期間") & ": " & vDateB & "-" & vDateE
                sLine = _T("期間") & ": " & vDateB & "-" & vDateE
                frm.AddFGLine(sLine)

                .FontSize = 10
                .FontBold = False

                sFmt = "2500#>550#>570#>900;"
                sHeader = _T("品  項#單價#數量#金額;")
                frm.AddFGLine(sHeader)
            Else
                .FontSize = 10
                .FontBold = True

                .Paragraph = _T("類別轉入統計表")
                .Paragraph = _T("店名") & ": " & gStoreID
                .Paragraph = _T("期間") & ": " & vDateB
                .Paragraph = "       - " & vDateE

                .FontSize = 9
                .FontBold = False
                .Columns = 1

                sFmt = "2000#>550#>550#>750;"
                sHeader = _T("品  項#單價#數量#金額;")
                frm.AddFGLine(sHeader)

                .TextAlign = VSPrinter8Lib.TextAlignSettings.taJustBottom
            End If

            vTotAmt = 0

            ' The left join keeps Prodrpt rows that have no matching MenuItem name; their TypeNo
            ' comes back null and becomes "" below. The NULL checks stop the 'NI' filters from
            ' dropping those rows.
            bmADODB.vSQL = "select mi.TypeNo, mi.ItemNo, p.ItemName, Sum(p.inqty) as SumQty , sum(p.Price * p.inqty) as sumamt "
            bmADODB.vSQL = bmADODB.vSQL & " From Prodrpt p Left Join MenuItem mi "
            bmADODB.vSQL = bmADODB.vSQL & "   ON ( p.ItemName = mi.ItemName ) "
            bmADODB.vSQL = bmADODB.vSQL & " where p.ProdDate >= " & FitsDB.goFC.QuotDate(vDateB)
            bmADODB.vSQL = bmADODB.vSQL & "   AND p.ProdDate <= " & FitsDB.goFC.QuotDate(vDateE)
            bmADODB.vSQL = bmADODB.vSQL & "   AND ( mi.KPType is NULL or mi.KPType <> 'NI' )"
            bmADODB.vSQL = bmADODB.vSQL & "   AND ( mi.ItemType is NULL or mi.ItemType <> 'NI' )"
            bmADODB.vSQL = bmADODB.vSQL & " GROUP By mi.TypeNo, mi.ItemNo, p.ItemName"
            ' Ordering by TypeNo first keeps each type's rows together, which the type-change test
            ' below depends on.
            bmADODB.vSQL = bmADODB.vSQL & " Order BY mi.TypeNo, mi.ItemNo, p.ItemName"

            oRs = FitsDB.goFC.Execute(bmADODB.vSQL)
            Do While Not oRs.EOF
                sTypeNo = oRs("TypeNo") & ""
                ' A type change closes the previous group: its subtotal line is printed, unless
                ' this is the first group, and then the counters are reset and a new header is
                ' printed.
                If sTypeNo <> sLastTypeNo Then
                    If sLastTypeNo <> "" Then
                        sLine = _T("類別") & ": " & sTypeName & _T("#合計#") & vSubQty & "#" & FormatFS(vSubAmt, gAmtFmt)

                        .AddTable(sFmt, "", sLine)
                        frm.AddFGLine(sLine)
                        .Paragraph = ""
                    End If

                    vSubQty = 0 : vSubAmt = 0

                    bmADODB.vSQL = "Select * FROM MENUTYPE"
                    bmADODB.vSQL = bmADODB.vSQL & " WHERE TypeNo = " & ValFS(sTypeNo)

                    oRs2 = FitsDB.goFC.Execute(bmADODB.vSQL)
                    ' A TypeNo with no MENUTYPE row is still printed, under a placeholder type
                    ' name.
                    If oRs2.EOF Then
                        sTypeName = _T("(取消)")
                        Price2Cap = ""
                        Price3Cap = ""
                        Price1Cap = ""
                    Else
                        sTypeName = oRs2("TypeName") & ""
                        Price1Cap = oRs2("Price1Cap") & ""
                        Price2Cap = oRs2("Price2Cap") & ""
                        Price3Cap = oRs2("Price3Cap") & ""
                    End If

                    sHeader = _T("品項名稱#單價#數量#金額;")

                    .AddTable(sFmt, "", sHeader)
                    frm.AddFGLine(sHeader)
                    sLastTypeNo = sTypeNo
                End If

                sItemName = oRs("ItemName") & ""

                vQty = ValFS(oRs("SumQty") & "")

                ' The price comes from the MENUITEM row matching both the name and the type, not
                ' from the query's summed amount.
                bmADODB.vSQL = "Select * From MENUITEM WHERE ItemName = " & QuotStr(sItemName)
                bmADODB.vSQL = bmADODB.vSQL & " AND TypeNo  = " & ValFS(sTypeNo)

                oRs2 = FitsDB.goFC.Execute(bmADODB.vSQL)
                If Not oRs2.EOF Then
                    nPrice = oRs2("Price1") & ""
                    ' A Price1 of exactly "0.01" is shown as NA, as is an item with no matching
                    ' row.
                    If nPrice = "0.01" Then
                        nPrice = "NA"
                    End If
                Else
                    nPrice = "NA"
                End If

                ' For example, a Price1 of "35" and a SumQty of 4 give 140, which is added to the
                ' type subtotal and to the grand total.
                vAmt = ValFS(nPrice) * vQty

                vSubQty = vSubQty + vQty
                vSubAmt = vSubAmt + vAmt
                vTotAmt = vTotAmt + vAmt

                sLine = sItemName & "#"
                sLine = sLine & nPrice & "#"
                sLine = sLine & vQty & "#"
                sLine = sLine & FormatFS(vAmt, gAmtFmt)

                ' Zero-quantity items are left off the printout, though they were already added to
                ' the totals above, where they add nothing.
                If vQty = 0 Then
                    'do nothing
                Else
                    .AddTable(sFmt, sHeader, sLine, "", "", True)
                    frm.AddFGLine(sLine)
                End If

                oRs.MoveNext()
            Loop

            ' The last group's subtotal is printed here, because the loop only closes a group when
            ' the next type starts.
            sLine = _T("類別") & ": " & sTypeName & _T("#合計#") & vSubQty & "#" & FormatFS(ValFS(vSubAmt), gAmtFmt)
            frm.AddFGLine(sLine)
            .AddTable(sFmt, "", sLine)
            .Paragraph = ""
            .Paragraph = _T(" [轉入金額合計:") & FormatFS(vTotAmt, gAmtFmt) & "] "

            sLine = _T(" [轉入金額合計:") & FormatFS(vTotAmt, gAmtFmt) & "]"
            frm.AddFGLine(sLine)
            ' Columns is set back to 1 before EndDoc so the layout ends in one column whichever
            ' branch was taken.
            .Columns = 1
            .EndDoc()

        End With

        Me.Cursor = Cursors.Default

        ' The cursor is reset before the modal preview opens, so it does not stay busy while the
        ' report is on screen.
        frm.ShowDialog()

' Both the normal path and the error path finish here. Resume Next keeps cleanup going even if the
' form fails to dispose.
Exit_Renamed:
        On Error Resume Next
        Me.Cursor = Cursors.Default
        frm.Dispose()
        Exit Sub

Err_Renamed:
        ErrorProc("cmdProdInByMenuType_Click")
        Resume Exit_Renamed
        Resume Next
    End Sub

End Class
