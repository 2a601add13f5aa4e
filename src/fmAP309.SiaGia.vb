' Two button handlers print production-report summaries for the date range in txtDateB and
' txtDateE. Each builds a VSPrinter document inside a new frmVSPBlank and then shows it modally.
' The first groups Prodrpt rows by menu type and item, reprices each item from MENUITEM.Price1,
' and prints per-type subtotals plus a grand total. The second groups the same filtered rows by KP
' type and prints the query's summed amounts with one overall total. Both build their SQL in the
' form-level vSQL, run it through goFC, and on an error call ErrorProc and continue at ExitSub,
' which restores the cursor.
Imports VSPrinter8Lib
Partial Public Class fmAP309
    Inherits System.Windows.Forms.Form

    Private Sub cmdSiaGiaByMenuType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) _
    Handles cmdSiaGiaByMenuType.Click

        ' Any runtime error jumps to ErrHandler, which reports it and resumes at ExitSub so the
        ' wait cursor set below is reset.
        On Error GoTo ErrHandler

        Dim vFirstDate As String = ""
        Dim vLastDate As String = ""

        Dim vrsProd As FitsRS
        Dim vrsMenuItem As FitsRS

        Dim vDateB As Object
        Dim VDateE As Object
        Dim vDate As Object

        Dim vTypeNo As Object
        Dim vTypeName As Object
        Dim vPrice1Cap As Object
        Dim vPrice2Cap As Object
        Dim vPrice3Cap As Object
        Dim vGrandAmt As Object

        Dim vItemName As Object
        Dim vLine As Object
        Dim vHead As Object
        Dim vFrmt As Object
        Dim vPrice As Object
        Dim vQty As Object
        Dim vAmt As Object
        Dim vLastType As Object

        Dim vTotQty As Object

        Dim vTotAmt As Object

        Const vHdr As String = "類別下架統計表"
        Dim vPrinter As Object

        Dim vPrtDlg As frmVSPBlank


        vDateB = txtDateB.Text
        VDateE = txtDateE.Text

        ' CVDate raises an error if the start-date text is not a date, which sends control to
        ' ErrHandler before any document is built.
        vDate = CVDate(vDateB)

        Me.Cursor = Cursors.WaitCursor

        Call DoEvents()

        vPrtDlg = New frmVSPBlank

        ' The stored printer setting is applied first, and a non-empty txtPrinter then overrides
        ' it. Each is applied only if IsPrinterInstalled accepts it; otherwise the dialog's
        ' default device stays.
        vPrinter = GetSetting("AP7", "KP", "CPrinter", "")

        If vPrinter <> "" Then
            If vPrtDlg.IsPrinterInstalled(vPrinter) Then vPrtDlg.vsp.Device = vPrinter
        End If

        If txtPrinter.Text <> "" Then
            vPrinter = txtPrinter.Text
            If vPrtDlg.IsPrinterInstalled(vPrinter) Then vPrtDlg.vsp.Device = vPrinter
        End If

        vPrtDlg.fvHeader = _T(vHdr)
        vPrtDlg.fvProgID = App.EXEName & "_FreeT"

        vPrtDlg.ResetPage(10, "")

        With vPrtDlg.vsp


            .MarginLeft = 500
            .MarginRight = 500


            .StartDoc()

            .TableSep = "#;"

            ' Pages wider than 5000 units get a two-column layout whose header lines are also
            ' passed to AddFGLine. Narrower pages use one column, a smaller font and narrower
            ' table widths (2000 instead of 2500 for the name column).
            If .PageWidth > 5000 Then

                .Columns = 2
                .FontSize = BASE_FNTSIZ

                .FontBold = True

                .TextAlign = TextAlignSettings.taLeftTop

                .Paragraph = _T("    " & vHdr)

                .Paragraph = _T("店名") & ": " & gStoreID
                vLine = _T("店名") & ": " & gStoreID
                vPrtDlg.AddFGLine(vLine)

                .Paragraph = _T("期間") & ": " & vDateB & "-" & VDateE
                vLine = _T("期間") & ": " & vDateB & "-" & VDateE
                vPrtDlg.AddFGLine(vLine)

                .FontSize = BASE_FNTSIZ - 1

                .FontBold = False

                ' With TableSep "#;", '#' separates cells and ';' ends a row; each cell spec is a
                ' width, and '>' right-aligns price, quantity and amount.
                vFrmt = "2500#>550#>570#>900;"
                vHead = _T("品  項#單價#數量#金額;") : vPrtDlg.AddFGLine(vHead)

            Else

                .FontSize = BASE_FNTSIZ - 1

                .FontBold = True

                .Paragraph = _T(vHdr)

                .Paragraph = _T("店名") & ": " & gStoreID

                .Paragraph = _T("期間") & ": " & vDateB
                .Paragraph = "       - " & VDateE

                .FontSize = BASE_FNTSIZ - 2

                .FontBold = False

                .Columns = 1

                vFrmt = "2000#>550#>550#>750;"


                vHead = _T("品  項#單價#數量#金額;")

                vPrtDlg.AddFGLine(vHead)

                .TextAlign = TextAlignSettings.taRightMiddle

            End If

            vGrandAmt = 0

            ' The left join keeps production rows whose name has no MenuItem match, and the IS
            ' NULL tests let those rows past the 'NI' exclusions, so they group under a null
            ' TypeNo. Ordering by TypeNo keeps each type's rows together, which the control break
            ' below relies on.
            vSQL = "select mi.TypeNo, mi.ItemNo, p.ItemName, Sum(p.odqty) as SumQty , sum(p.Price * p.odqty) as sumamt "
            vSQL = vSQL & " From Prodrpt p Left Join MenuItem mi "
            vSQL = vSQL & "   ON ( p.ItemName = mi.ItemName ) "
            vSQL = vSQL & " where p.ProdDate >= " & goFC.QuotDate(vDateB)
            vSQL = vSQL & "   AND p.ProdDate <= " & goFC.QuotDate(VDateE)
            vSQL = vSQL & "   AND ( mi.KPType is NULL or mi.KPType <> 'NI' )"
            vSQL = vSQL & "   AND ( mi.ItemType is NULL or mi.ItemType <> 'NI' )"
            vSQL = vSQL & " GROUP By mi.TypeNo, mi.ItemNo, p.ItemName"
            vSQL = vSQL & " Order BY mi.TypeNo, mi.ItemNo, p.ItemName"


            vrsProd = goFC.Execute(vSQL)

            While Not vrsProd.EOF

                ' A null TypeNo becomes an empty string through concatenation with "".
                vTypeNo = vrsProd("TypeNo") & ""

                ' Control break: a new type first closes the previous type's subtotal row, then
                ' resets the counters, loads the type's name and captions, and prints a fresh
                ' column header.
                If (vTypeNo <> vLastType) Then

                    If (vLastType <> "") Then

                        vLine = _T("類別") & ": " & vTypeName & _T("#合計#") & vTotQty & "#" & FormatFS(vTotAmt, gAmtFmt)

                        .AddTable(vFrmt, , vLine)

                        vPrtDlg.AddFGLine(vLine)

                        .Paragraph = ""

                    End If

                    vTotQty = 0
                    vTotAmt = 0

                    vSQL = "Select * FROM MENUTYPE"
                    vSQL = vSQL & " WHERE TypeNo = " & ValFS(vTypeNo)

                    vrsMenuItem = goFC.Execute(vSQL)

                    ' A TypeNo with no MENUTYPE row is labelled with the fixed placeholder text,
                    ' and its captions are blanked.
                    If vrsMenuItem.EOF Then

                        vTypeName = _T("(取消)")
                        vPrice2Cap = ""
                        vPrice3Cap = ""
                        vPrice1Cap = ""

                    Else

                        vTypeName = vrsMenuItem("TypeName") & ""
                        vPrice1Cap = vrsMenuItem("Price1Cap") & ""
                        vPrice2Cap = vrsMenuItem("Price2Cap") & ""
                        vPrice3Cap = vrsMenuItem("Price3Cap") & ""

                    End If

                    vHead = _T("品項名稱#單價#數量#金額;")

                    .AddTable(vFrmt, , vHead)

                    vPrtDlg.AddFGLine(vHead)

                    vLastType = vTypeNo

                End If

                vItemName = vrsProd("ItemName") & ""

                vQty = ValFS(vrsProd("SumQty") & "")

                ' The printed price is MENUITEM.Price1 for this name and type, not the summed
                ' amount the query returned. A price of exactly "0.01", or no matching item, is
                ' shown as "NA".
                vSQL = "Select * From MENUITEM WHERE ItemName = " & QuotStr(vItemName)
                vSQL = vSQL & " AND TypeNo  = " & ValFS(vTypeNo)

                vrsMenuItem = goFC.Execute(vSQL)

                If Not vrsMenuItem.EOF Then
                    vPrice = vrsMenuItem("Price1") & ""
                    If vPrice = "0.01" Then vPrice = "NA"
                Else
                    vPrice = "NA"
                End If

                ' For example, a Price1 of 35 and a SumQty of 3 give a vAmt of 105, which is added
                ' to both the type subtotal and vGrandAmt.
                vAmt = ValFS(vPrice) * vQty

                vTotQty = vTotQty + vQty
                vTotAmt = vTotAmt + vAmt
                ' vGrandAmt is never reset per category, so it becomes the grand total printed at
                ' the end.
                vGrandAmt = vGrandAmt + vAmt

                vLine = vItemName & "#"

                vLine = vLine & vPrice & "#"

                vLine = vLine & vQty & "#"
                vLine = vLine & FormatFS(vAmt, gAmtFmt)

                ' Rows with zero quantity are left out of the table and out of AddFGLine, though
                ' their values have already been added to the totals.
                If (vQty = 0) Then

                Else

                    .AddTable(vFrmt, vHead, vLine, , , True)

                    vPrtDlg.AddFGLine(vLine)

                End If

                vrsProd.MoveNext()

            End While

            ' The break logic only closes a type when the next one starts, so the last type's
            ' subtotal is written here, followed by the grand total.
            vLine = _T("類別") & ": " & vTypeName & _T("#合計#") & vTotQty & "#" _
            & FormatFS(ValFS(vTotAmt), gAmtFmt)

            vPrtDlg.AddFGLine(vLine)

            .AddTable(vFrmt, , vLine)

            .Paragraph = ""

            .Paragraph = _T(" [下架金額合計:") & FormatFS(vGrandAmt, gAmtFmt) & "] "

            vLine = _T(" [下架金額合計:") & FormatFS(vGrandAmt, gAmtFmt) & "]"

            vPrtDlg.AddFGLine(vLine)

            .Columns = 1

            .EndDoc()

        End With

        ' The cursor is restored before ShowDialog, which blocks until the preview window closes.
        Me.Cursor = Cursors.Default

        vPrtDlg.ShowDialog()

ExitSub:

        On Error Resume Next

        Me.Cursor = Cursors.Default

        Return

ErrHandler:
        ' ErrorProc reports the error under this handler's name; Resume ExitSub then clears the
        ' error and restores the cursor.
        ErrorProc("cmdSiaGiaByMenuType_Click")

        Resume ExitSub

        Resume Next

    End Sub


    Private Sub cmdSiaGiaByKPType_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdSiaGiaByKPType.Click

        On Error GoTo ErrHandler

        Dim vFirstDate As String = ""
        Dim vLastDate As String = ""

        Dim vrsProd As FitsRS

        Dim vDateB As Object
        Dim VDateE As Object

        Dim vFrmt As Object
        Dim vLine As Object
        Dim vHead As Object
        Dim vTotAmt As Object
        Dim vAmt As Object
        Dim vKpType As Object

        Dim vKpTypeName As Object

        Dim vPrinter As Object
        Dim vPrtDlg As frmVSPBlank

        vDateB = txtDateB.Text
        VDateE = txtDateE.Text

        vPrtDlg = New frmVSPBlank

        vPrtDlg.fvHeader = _T("部門下架統計表")

        ' Only the stored printer setting is consulted here; there is no txtPrinter override as in
        ' the menu-type report.
        vPrinter = GetSetting("AP7", "KP", "CPrinter", "")

        If Not vPrtDlg.IsPrinterInstalled(vPrinter) Then
        Else
            vPrtDlg.vsp.Device = vPrinter
        End If

        With vPrtDlg.vsp

            .MarginLeft = 300
            .MarginRight = 300

            .PhysicalPage = False

            .StartDoc()
            ' Wide pages switch to two columns only after StartDoc, in the same way as the
            ' menu-type report.
            If .PageWidth > 5000 Then .Columns = 2

            .FontSize = 12
            .FontBold = True
            .TextAlign = TextAlignSettings.taRightMiddle

            .Paragraph = _T("部門下架統計表")
            .Paragraph = _T("店名") & ": " & gStoreID

            .CurrentY = .CurrentY + 150

            .FontSize = BASE_FNTSIZ - 2
            .FontBold = False

            .TextAlign = TextAlignSettings.taRightTop

            .Paragraph = _T("統計期間") & ": " & vDateB & _T(" 至 ") & VDateE

            .CurrentY = .CurrentY + 150

            .LineSpacing = 120

            .SpaceBefore = 50

            .TableSep = "#;"

            .FontBold = False
            .FontSize = BASE_FNTSIZ - 1

            ' The kitchen name is left-aligned, the code is centred and the amount is
            ' right-aligned, with widths of 1400, 700 and 1200.
            vFrmt = "<1400#^700#>1200;"

            vHead = _T("廚房部門#代號#下架金額;")

            .AddTable(vFrmt, , vHead, , Drawing.Color.Yellow, True)

            ' This uses the same join and filters as the menu-type report but groups by KP type
            ' only, so each result row is one KP type. Items with no MenuItem match form a single
            ' null-type group.
            vSQL = "select mi.kptype , Sum(p.odqty) as SumQty , sum(p.Price * p.odqty) as sumamt "
            vSQL = vSQL & " From Prodrpt p Left Join MenuItem mi "
            vSQL = vSQL & "   ON ( p.ItemName = mi.ItemName ) "
            vSQL = vSQL & " where p.ProdDate >= " & goFC.QuotDate(vDateB)
            vSQL = vSQL & "   AND p.ProdDate <= " & goFC.QuotDate(VDateE)
            vSQL = vSQL & "   AND ( mi.KPType is NULL or mi.KPType <> 'NI' )"
            vSQL = vSQL & "   AND ( mi.ItemType is NULL or mi.ItemType <> 'NI' )"
            vSQL = vSQL & " GROUP By mi.kptype "
            vSQL = vSQL & " Order BY mi.kptype "

            vrsProd = goFC.Execute(vSQL)

            While Not vrsProd.EOF

                vKpType = vrsProd("KPtype") & ""
                ' Unlike the menu-type report, the amount comes straight from the query's sum of
                ' Price times odqty rather than from MENUITEM prices.
                vAmt = ValFS(vrsProd("SumAmt") & "")

                vTotAmt = vTotAmt + vAmt

                ' GetCodeDscp fills vKpTypeName when it finds a description; otherwise the name is
                ' the code followed by a fixed suffix.
                If Not GetCodeDscp("KPTYPE", vKpType, vKpTypeName) Then vKpTypeName = vKpType & _T("廚房")

                vLine = vKpTypeName & "#"
                vLine = vLine & vKpType & "#"
                vLine = vLine & FormatFS(vAmt, gAmtFmt) & ";"

                .AddTable(vFrmt, vHead, vLine, Drawing.Color.Yellow, , True)


                vrsProd.MoveNext()

            End While

            ' The totals row leaves the code column empty and shows the sum of every group's
            ' amount accumulated in the loop.
            vLine = _T("合計:") & "#"
            vLine = vLine & "" & "#"
            vLine = vLine & FormatFS(ValFS(vTotAmt), gAmtFmt) & ";"

            .AddTable(vFrmt, vHead, vLine, Drawing.Color.Yellow, , True)

            .CurrentY = .CurrentY + 200

            .EndDoc()

        End With

        vPrtDlg.ShowDialog()

ExitSub:

        On Error Resume Next

        Me.Cursor = Cursors.Default

        Return

ErrHandler:
        ErrorProc("cmdSiaGiaByKPType_Click")

        Resume ExitSub

        Resume Next

    End Sub

End Class
