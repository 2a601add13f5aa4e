' Builds a printable report of returned items, meaning order lines with a negative quantity,
' between the two dates typed on the form. The report can be limited to items picked in a menu
' selection dialog. Each ORDERI row from the query is written three ways: into the print document
' through vsp.AddTable, into frm through AddFGLine, and into the fglist grid as '#'-separated
' text. Quantity and amount are summed along the way and printed as a closing totals row. Any
' runtime error jumps to ErrHand, which reports it through ErrorProc and leaves the procedure.
Imports C1.Win.C1FlexGrid.Classic
Partial Public Class fmAP309
    Inherits System.Windows.Forms.Form

    Private Sub cmdPrintReturn1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrintReturn1.Click
        On Error GoTo ErrHand
        Dim oRs As FitsRS
        Dim frm As frmPrint
        Dim vDateB, vDateE As Object
        Dim vItemName As Object
        Dim vItem As Object
        Dim vTableName As Object
        Dim vOrderUserID As Object
        Dim vOrderDateTime As Object
        Dim vQty As Object
        Dim vAmt As Object
        Dim vOrderRemark As Object
        Dim vDelMark As Object
        Dim vKPort As Object
        Dim vOrderDate As Object
        Dim vRefCheckNO As Object
        Dim vRowCount, vSumQty, vSumAmt As Object
        Dim vTmp As String = ""
        Dim mData As Object
        Dim i As Integer
        Dim mTableW As Object
        Dim mTitleS As Object
        Dim fg As C1FlexGridClassic


        vDateB = txtDateB.Text
        vDateE = txtDateE.Text

        frm = New frmPrint
        frm.ResetPage(15)
        frm.fvHeader = _T("單品退菜明細表_", "") & FormatFS(vDateE, "yyyyMMdd")
        frm.fvProgID = App.EXEName & "R1"
        ' '#' splits columns and ';' ends a row in every data string built below.
        frm.vsp.TableSep = "#;"
        ' The grid is given the same separators, so the strings sent to the print table also split
        ' into the same cells in fglist.
        fglist.ClipSeparators = frm.vsp.TableSep

        ' Clears output from any earlier click, so rows are not appended to an old report.
        fglist.Rows = 0

        vItemName = ""
        If chkSelectFRitem.Checked Then
            ' If the dialog returns False, or no row is selected, vItemName stays empty and the
            ' query applies no item filter.
            If fmMenuDisp.SelectItem() Then
                fg = fmMenuDisp.fgList
                ' Starts at row 1, skipping row 0, and reads the name from column 2. With two
                ' selected names A and B, the result is QuotStr(A),QuotStr(B), ready for an SQL IN
                ' list.
                For i = 1 To fg.Rows - 1
                    If fg.IsSelected(i) Then
                        If vItemName = "" Then
                            vItemName = QuotStr(fg(i, 2), False)
                        Else
                            vItemName = vItemName & "," & QuotStr(fg(i, 2), False)
                        End If
                    End If
                Next
                fg = Nothing
            End If
        End If


        '銷售明細
        vSQL = "   SELECT i.* "
        vSQL = vSQL & "   From ORDERI i "
        vSQL = vSQL & " WHERE 1 = 1 "
        vSQL = vSQL & "   AND OrderDate >= " & FitsDB.goFC.QuotDate(vDateB)
        vSQL = vSQL & "   AND OrderDate <= " & FitsDB.goFC.QuotDate(vDateE)
        ' Returns are stored as negative quantities, so only those lines are selected.
        vSQL = vSQL & "   AND i.Qty < 0  "
        If vItemName <> "" Then
            vSQL = vSQL & "   AND i.Itemname in ( " & vItemName & ")"
        End If
        vSQL = vSQL & " ORDER BY i.OrderDate, i.FileDate "
        oRs = FitsDB.goFC.Execute(vSQL, 0)
        If oRs.EOF = False Then
        End If

        With frm.vsp
            .StartDoc()
            .CurrentY += 200
            .TextAlign = VSPrinter8Lib.TextAlignSettings.taRightBottom
            .Paragraph = _T("統計期間", "") & ": " & vDateB & _T(" 至 ", "") & vDateE
            frm.AddFGLine(_T("統計期間", "") & ": " & vDateB & _T(" 至 ", "") & vDateE)
            mData = _T("#統計期間:#", "") & vDateB & _T("#至#", "") & vDateE
            fglist.AddItem(mData)
            .CurrentY += 500
            .FontBold = False
            .FontSize = 11

            ' Gives nine columns, one per title in mTitleS. Each column has an alignment prefix (^
            ' centre, < left, > right) followed by its width.
            mTableW = "^1350#^1050#<800#<2100#>650#>850#>950#<1300#<1300;"
            mTitleS = "營業日期#時間#桌號#項目名稱#數量#金額#退菜人#說明#單號;"
            .AddTable(mTableW, "", mTitleS, "", Color.Yellow, True)
            frm.AddFGLine(mTitleS)
            mData = mTitleS
            ' Mid drops the trailing ';', so "a#b;" becomes "a#b" and the grid gets one row split
            ' on '#'.
            fglist.AddItem(Mid(mData, 1, Len(mData) - 1))

            vRowCount = 0
            vSumQty = 0
            vSumAmt = 0
            Do While oRs.EOF = False
                vRowCount = vRowCount + 1
                vOrderDate = oRs("OrderDate") & ""
                vRefCheckNO = oRs("RefCheckNo") & ""
                vItem = oRs("ItemName") & ""
                vTableName = oRs("tblName") & ""
                ' ValFS makes the values numeric, so the running sums add rather than join text.
                vQty = ValFS(oRs("Qty") & "")
                vAmt = ValFS(oRs("Amt") & "")
                vOrderUserID = oRs("OrderUserID") & ""
                vOrderDateTime = oRs("ordertime") & ""
                vOrderRemark = oRs("Remark") & ""
                vKPort = oRs("KPort") & ""
                vDelMark = oRs("DelMark") & ""
                ' Lines whose KPort equals 補單 get that marker appended to the remark shown in the
                ' report.
                If vKPort = _T("補單", "") Then
                    vOrderRemark = vOrderRemark & "-" & vKPort
                Else
                    vOrderRemark = vOrderRemark
                End If
                ' vSumQty totals quantity and vSumAmt totals amount; these feed the totals row.
                vSumQty = vSumQty + vQty
                vSumAmt = vSumAmt + vAmt
                mData = ""
                ' Fields are joined in the same order as the column titles, so each value lands
                ' under its heading.
                mData = mData & FormatFS(vOrderDate, "YYYY/MM/DD") & "#"
                mData = mData & vOrderDateTime & "#"
                mData = mData & vTableName & "#"
                mData = mData & vItem & "#"
                mData = mData & vQty & "#"
                mData = mData & vAmt & "#"
                mData = mData & vOrderUserID & "#"
                mData = mData & vOrderRemark & "#"
                mData = mData & vRefCheckNO & ";"
                ' Unlike the header call, the title string goes in the header slot and mData in
                ' the body slot.
                .AddTable(mTableW, mTitleS, mData, Color.Yellow, "", True)
                frm.AddFGLine(mData)
                fglist.AddItem(Mid(mData, 1, Len(mData) - 1))
                oRs.MoveNext()
            Loop

            ' Both branches build the same totals row.
            If vItemName <> "" Then
                mData = ""
                ' The three leading '#' leave the first columns blank, so the label sits in the
                ' item-name column and the sums fall under the quantity and amount headings.
                mData = mData & _T("###合計:", "") & "#"
                mData = mData & vSumQty & "#"
                mData = mData & vSumAmt & "##;"
                .AddTable(mTableW, mTitleS, mData, Color.Yellow, "", True)
                frm.AddFGLine(mData)
                fglist.AddItem(Mid(mData, 1, Len(mData) - 1))

            Else
                mData = ""
                mData = mData & _T("###合計:", "") & "#"
                mData = mData & vSumQty & "#"
                mData = mData & vSumAmt & "##;"
                .AddTable(mTableW, mTitleS, mData, Color.Yellow, "", True)
                frm.AddFGLine(mData)
                fglist.AddItem(Mid(mData, 1, Len(mData) - 1))
            End If

        End With

        ' The document must be closed before the preview dialog shows it modally.
        frm.vsp.EndDoc()
        frm.ShowDialog()

ExitProc:
        On Error Resume Next
        Exit Sub

ErrHand:
        ' ErrorProc receives the procedure name, then control goes to ExitProc to leave the
        ' routine.
        ErrorProc("cmdPrintReturn1_Click")
        GoTo ExitProc
        Resume Next
    End Sub

End Class
