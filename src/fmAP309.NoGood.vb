' Builds two print previews of Prodi sales rows whose price type is '4', for the date range in
' txtDateB and txtDateE, each laid out on a new frmVSPBlank. One handler groups by menu category,
' with item lines and per-category subtotals priced from MENUITEM Price1. The other groups by
' kitchen department and uses the summed Prodi amounts. Both follow the same order: pick a
' printer, StartDoc, write the header and table title, query, loop to EOF adding rows, write the
' total, EndDoc, then ShowDialog. Errors jump to a handler that reports through bmBase.ErrorProc
' and restores the default cursor.
Imports ADODB

Partial Public Class fmAP309
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Walks the grouped query once and uses TypeNoOld as a control break. When the type changes,
    ''' it first closes the previous category with a subtotal, then fetches the new category's name
    ''' and prints a fresh column title. QtyT and AmtT reset for each category, while AmtT2 carries
    ''' the grand amount across all of them. Each printed table line also goes to frm.AddFGLine, so
    ''' the preview keeps a parallel copy of what vsp prints.
    ''' </summary>
    Private Sub cmdNoGoodByMenuType_Click(sender As System.Object, e As System.EventArgs) Handles cmdNoGoodByMenuType.Click
        On Error GoTo ErrHand
        Dim frm As frmVSPBlank
        Dim rs As FitsRS
        Dim rs2 As FitsRS
        Dim MsgTxt As String = ""
        Dim LogTxt As String = ""
        Dim vDateB As Object
        Dim vDateE As Object
        Dim SDate As Object
        Dim EDate As Object
        Dim Sql As Object
        Dim strsum As Object
        Dim QtyT As Object
        Dim AmtT As Object
        Dim AmtT2 As Object
        Dim Price As Object
        Dim strItemAmt As Object
        Dim PrtTable As Object
        Dim strItem As Object
        Dim SngQty As Object
        Dim SubAmt As Object
        Dim SubPrice As Object
        Dim strItemQty As Object
        Dim TypeNo As Object
        Dim TypeName As Object
        Dim TypeNoOld As Object
        Dim strTitle As Object
        Dim Price1Cap As Object
        Dim Price2Cap As Object
        Dim Price3Cap As Object

        vDateB = txtDateB.Text
        vDateE = txtDateE.Text

        SDate = bmBase.CVDate(vDateB)

        ' DoEvents lets the wait cursor appear before the queries below hold the UI thread.
        Cursor = System.Windows.Forms.Cursors.WaitCursor
        DoEvents()

        frm = New frmVSPBlank

        '供KP列印用
        Dim sPrinterName As Object
        ' The saved KP printer is applied only when it is installed; otherwise vsp keeps its
        ' current device.
        sPrinterName = GetSetting("AP7", "KP", "CPrinter", "")
        If sPrinterName <> "" Then
            If frm.IsPrinterInstalled(sPrinterName) Then
                frm.vsp.Device = sPrinterName
            End If
        End If

        ' A printer typed into txtPrinter is applied after the saved one, so it wins when both are
        ' installed.
        If txtPrintER.Text <> "" Then
            sPrinterName = txtPrinter.Text
            If frm.IsPrinterInstalled(sPrinterName) Then
                frm.vsp.Device = sPrinterName
            End If
        End If
        frm.fvHeader = bmBase._T("類別不良統計表")
        frm.fvProgID = App.EXEName & "_FreeT"
        frm.ResetPage(10)

        With frm.vsp
            .MarginLeft = 500
            .MarginRight = 500

            .StartDoc()
            ' '#' separates columns and ';' ends a row in every PrtTable layout and row string
            ' below.
            .TableSep = "#;"

            ' Pages wider than 5000 get two columns and a wider item column. Narrower pages use
            ' one column and split the period across two lines.
            If .PageWidth > 5000 Then
                .Columns = 2
                .FontSize = 11
                .FontBold = True
                .TextAlign = VSPrinter8Lib.TextAlignSettings.taLeftTop
                .Paragraph = bmBase._T("類別不良統計表")
                .Paragraph = bmBase._T("店名") & ": " & gStoreID '增加列印店號店名
                strsum = (bmBase._T("店名") & ": " & gStoreID)
                frm.AddFGLine(strsum)
                .Paragraph = bmBase._T("期間") & ": " & vDateB & "-" & vDateE
                strsum = bmBase._T("期間") & ": " & vDateB & "-" & vDateE
                frm.AddFGLine(strsum)

                .FontSize = 10
                .FontBold = False
                ' Widths for the item, price, quantity and amount columns; '>' right-aligns the
                ' three numeric ones.
                PrtTable = "2500#>550#>570#>900;"

                '單價、數量、金額
                strTitle = bmBase._T("品  項#單價#數量#金額;")

                frm.AddFGLine(strTitle)
            Else
                '收銀機紙較窄, 且不另雙聯, 採單欄平舖
                .FontSize = 10
                .FontBold = True
                .Paragraph = bmBase._T("類別不良統計表")
                .Paragraph = bmBase._T("店名") & ": " & gStoreID
                .Paragraph = bmBase._T("期間") & ": " & vDateB
                .Paragraph = Space(7) & "- " & vDateE
                .FontSize = 9
                .FontBold = False
                .Columns = 1
                PrtTable = "2000#>550#>550#>750;"

                '品項名稱#單價#數量#金額
                strTitle = bmBase._T("品  項#單價#數量#金額;")
                frm.AddFGLine(strTitle)

                .TextAlign = VSPrinter8Lib.TextAlignSettings.taRightBottom
            End If
            ' Grand total across all categories; unlike QtyT and AmtT, it is never reset inside
            ' the loop.
            AmtT2 = 0

            ' Only rows with pricetype '4' are counted. Rows with no matching MenuItem are kept,
            ' as are items with no ItemType.
            vSQL = "select mi.TypeNo, mi.ItemNo, p.ItemName, Sum(p.qty) as SumQty  "
            vSQL = vSQL & " From Prodi p Left Join MenuItem mi "
            vSQL = vSQL & "   ON ( p.ItemName = mi.ItemName ) "
            vSQL = vSQL & " where opDate >= " & goFC.QuotDate(vDateB)
            vSQL = vSQL & "   AND opDate <= " & goFC.QuotDate(vDateE)
            vSQL = vSQL & "   AND ( mi.KPType is NULL or mi.KPType <> 'NI' )"
            vSQL = vSQL & "   AND p.pricetype = '4' "
            vSQL = vSQL & "   AND ( mi.ItemType is NULL or mi.ItemType <> 'NI' )"
            vSQL = vSQL & " GROUP By mi.TypeNo, mi.ItemNo, p.ItemName"
            vSQL = vSQL & " Order BY mi.TypeNo, mi.ItemNo, p.ItemName"
            ' Rows arrive sorted by TypeNo, and the control break below relies on that order.
            ' Unsorted rows would print a category more than once.
            rs = goFC.Execute(vSQL)
            Do Until rs.EOF
                ' Appending "" turns a NULL TypeNo from an unmatched MenuItem into an empty
                ' string.
                TypeNo = rs("TypeNo") & ""
                If TypeNo <> TypeNoOld Then
                    ' Skips the subtotal on the first group, because TypeNoOld is still unset and
                    ' compares equal to an empty string.
                    If TypeNoOld <> "" Then
                        strsum = bmBase._T("類別") & ": " & TypeName & bmBase._T("#合計#") & QtyT & "#"
                        strsum = strsum & bmBase.FormatFS(AmtT, bmBase.gAmtFmt)
                        .AddTable(PrtTable, "", strsum)
                        frm.AddFGLine(strsum)
                        .Paragraph = ""
                    End If

                    QtyT = 0
                    AmtT = 0
                    vSQL = "Select * FROM MENUTYPE"
                    vSQL = vSQL & " WHERE TypeNo = " & bmBase.ValFS(TypeNo)
                    rs2 = goFC.Execute(vSQL)
                    ' A missing MENUTYPE row labels the category with the cancelled marker and
                    ' blank captions.
                    If rs2.EOF Then
                        TypeName = bmBase._T("(取消)")
                        Price2Cap = ""
                        Price3Cap = ""
                        Price1Cap = ""
                    Else
                        TypeName = rs2("TypeName") & ""
                        Price1Cap = rs2("Price1Cap") & ""
                        Price2Cap = rs2("Price2Cap") & ""
                        Price3Cap = rs2("Price3Cap") & ""
                    End If
                    strTitle = bmBase._T("品項名稱#單價#數量#金額;")
                    .AddTable(PrtTable, "", strTitle)
                    frm.AddFGLine(strTitle)
                    TypeNoOld = TypeNo
                End If
                strItem = rs("ItemName") & ""
                SngQty = bmBase.ValFS(rs("SumQty") & "")

                '依品項抓售價
                vSQL = "Select * From MENUITEM WHERE ItemName = " & bmBase.QuotStr(strItem)
                vSQL = vSQL & " AND TypeNo  = " & bmBase.ValFS(TypeNo)
                rs2 = goFC.Execute(vSQL)
                If Not rs2.EOF Then
                    SubPrice = rs2("Price1") & ""
                    If SubPrice = "0.01" Then
                        SubPrice = "NA"
                    End If
                Else
                    SubPrice = "NA"
                End If
                ' Example: Price1 120 and SumQty 3 give SubAmt 360, which is added to both the
                ' category total AmtT and the grand total AmtT2.
                SubAmt = bmBase.ValFS(SubPrice) * SngQty
                QtyT = QtyT + SngQty
                AmtT = AmtT + SubAmt
                AmtT2 = AmtT2 + SubAmt
                strsum = strItem & "#"
                strsum = strsum & SubPrice & "#"
                strsum = strsum & SngQty & "#"
                strsum = strsum & bmBase.FormatFS(SubAmt, bmBase.gAmtFmt)
                ' Rows whose summed quantity is zero still go into the totals but are not printed.
                If SngQty = 0 Then
                Else
                    .AddTable(PrtTable, strTitle, strsum, "", "", True)
                    frm.AddFGLine(strsum)
                End If
                rs.MoveNext()
            Loop
            'Print Last Total
            strsum = bmBase._T("類別") & ": " & TypeName & bmBase._T("#合計#") & QtyT & "#" & bmBase.FormatFS(bmBase.ValFS(AmtT), bmBase.gAmtFmt)
            frm.AddFGLine(strsum)
            .AddTable(PrtTable, "", strsum)
            .Paragraph = ""

            ' The grand amount is written both to the page and to the FG lines.
            .Paragraph = bmBase._T(" [不良金額合計:") & bmBase.FormatFS(AmtT2, bmBase.gAmtFmt) & "] "

            strsum = bmBase._T(" [不良金額合計:") & bmBase.FormatFS(AmtT2, bmBase.gAmtFmt) & "]"
            frm.AddFGLine(strsum)

            .Columns = 1
            .EndDoc()

        End With
        ' The cursor is restored before the modal preview opens, since ShowDialog blocks until the
        ' preview is closed.
        Cursor = System.Windows.Forms.Cursors.Default
        frm.ShowDialog()

Finished:
        On Error Resume Next
        Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub

ErrHand:
        ' Reports the error under the handler's name, then leaves through Finished so the cursor
        ' is reset.
        bmBase.ErrorProc("cmdNoGoodByMenuType_Click")
        GoTo Finished
        Resume Next

    End Sub

    ''' <summary>
    ''' Prints one row per kitchen department (KPType) with the summed Prodi amount of price-type
    ''' '4' sales, followed by a grand total row. Unlike the category report, it takes amounts
    ''' straight from Prodi and uses only the saved KP printer. It also writes to vsp alone, without
    ''' FG lines.
    ''' </summary>
    Private Sub cmdNoGoodByKPType_Click(sender As System.Object, e As System.EventArgs) Handles cmdNoGoodByKPType.Click
        On Error GoTo ErrHand
        Dim frm As frmVSPBlank
        Dim rs As FitsRS
        Dim LogTxt As String = ""
        Dim MsgTxt As String = ""
        Dim vDateB As Object
        Dim vDateE As Object
        Dim SDate As Object
        Dim EDate As Object
        Dim sPrinter As Object
        Dim Sql As Object
        Dim strsum As Object
        Dim AmtT As Object
        Dim SubAmt As Object
        Dim PrtTable As Object
        Dim Strsum2 As Object
        Dim strTitle As Object
        Dim repstring As Object

        Dim DataO As Object
        Dim Price As Object

        Dim strdish1 As Object
        Dim struom1 As Object
        Dim strs1 As Object

        Dim strdish As Object
        Dim strgroup As Object
        Dim strgroupold As Object
        Dim SngQty As Object

        Dim sDishType As Object
        Dim ADescp As Object
        Dim BDescp As Object


        vDateB = txtDateB.Text
        vDateE = txtDateE.Text


        frm = New frmVSPBlank

        '供KP列印用
        Dim sPrinterName As Object
        sPrinterName = GetSetting("AP7", "KP", "CPrinter", "")
        ' When the saved printer name is empty or not installed, vsp keeps its default device.
        If Not frm.IsPrinterInstalled(sPrinterName) Then
        Else
            frm.vsp.Device = sPrinterName
        End If

        With frm.vsp
            .MarginLeft = 300
            .MarginRight = 300
            .PhysicalPage = False

            .StartDoc()
            ' Wide pages print in two columns; narrow pages keep one.
            If .PageWidth > 5000 Then
                .Columns = 2
            End If

            .FontSize = 12
            .FontBold = True
            .TextAlign = VSPrinter8Lib.TextAlignSettings.taRightBottom
            .Paragraph = bmBase._T("部門不良統計表")
            .Paragraph = bmBase._T("店名") & ": " & gStoreID '增加列印店號店名
            ' Moving CurrentY down leaves extra space between the header and the period line.
            .CurrentY = .CurrentY + 150
            .FontSize = 9
            .FontBold = False
            .TextAlign = VSPrinter8Lib.TextAlignSettings.taLeftBottom

            .Paragraph = bmBase._T("統計期間") & ": " & vDateB & bmBase._T(" 至 ") & vDateE
            .CurrentY = .CurrentY + 150
            .LineSpacing = 120
            .SpaceBefore = 50
            .TableSep = "#;"
            .FontBold = False
            .FontSize = 10
            ' '<' left-aligns the department name, '^' centers its code and '>' right-aligns the
            ' amount.
            PrtTable = "<1400#^700#>1200;"
            strTitle = "廚房部門#代號#不良金額;"
            .AddTable(PrtTable, "", strTitle, "", Color.Yellow, True)

            vSQL = "select mi.kptype , Sum(p.qty) as SumQty , Sum(p.amt) as sumAmt  "
            vSQL = vSQL & " From Prodi p Left Join MenuItem mi "
            vSQL = vSQL & "   ON ( p.ItemName = mi.ItemName ) "
            vSQL = vSQL & " where p.OPDate >= " & goFC.QuotDate(vDateB)
            vSQL = vSQL & "   AND p.OPDate <= " & goFC.QuotDate(vDateE)
            vSQL = vSQL & "   AND ( mi.KPType is NULL or mi.KPType <> 'NI' )"
            vSQL = vSQL & "   AND ( mi.ItemType is NULL or mi.ItemType <> 'NI' )"
            vSQL = vSQL & "   AND p.pricetype = '4'  "
            ' Grouping only by KPType merges all items of a department. Items without a MenuItem
            ' match fall into one group whose KPType is NULL.
            vSQL = vSQL & " GROUP By mi.kptype "
            vSQL = vSQL & " Order BY mi.kptype "
            rs = goFC.Execute(vSQL)
            Do Until rs.EOF
                sDishType = rs("KPtype") & ""
                SubAmt = bmBase.ValFS(rs("SumAmt") & "")
                ' AmtT starts as Nothing, which late binding treats as zero on the first
                ' addition. It sums amounts, not quantities.
                AmtT = AmtT + SubAmt
                ' The department name comes from the KPTYPE code table. When the lookup fails, the
                ' code plus the word for kitchen is used; for example, a code A becomes A廚房.
                If Not bmADODB.GetCodeDscp("KPTYPE", CStr(sDishType), strdish, "", Nothing) Then
                    strdish = sDishType & bmBase._T("廚房")
                End If

                strsum = strdish & "#"
                strsum = strsum & sDishType & "#"
                strsum = strsum & bmBase.FormatFS(SubAmt, bmBase.gAmtFmt) & ";"
                .AddTable(PrtTable, strTitle, strsum, Color.Yellow, "", True)
                rs.MoveNext()
            Loop
            'Print Last Total
            strsum = bmBase._T("合計:") & "#"
            strsum = strsum & "" & "#"
            strsum = strsum & bmBase.FormatFS(bmBase.ValFS(AmtT), bmBase.gAmtFmt) & ";"
            .AddTable(PrtTable, strTitle, strsum, Color.Yellow, "", True)
            .CurrentY = .CurrentY + 200
            .EndDoc()
        End With

        ' This handler never sets a wait cursor, so on success the reset in Finished has nothing
        ' to undo.
        frm.ShowDialog()

Finished:
        On Error Resume Next
        Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub

ErrHand:
        ' Reports the error under this handler's name, then exits through Finished.
        bmBase.ErrorProc("cmdNoGoodByKPType_Click")
        GoTo Finished
        Resume Next

    End Sub

End Class
