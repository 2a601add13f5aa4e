' Builds and previews a per-item quantity and amount summary of orderi rows over a date range,
' with an optional item-code range and table-type filter, printed through a VSPrinter preview
' form. The click handler first queries the distinct item codes that match the filters. It then
' runs one grouped query per code, adds a table row for each nonzero quantity and adds it into
' grand totals for the footer. Each printed line is also passed to the form through AddFGLine. A
' runtime error goes to ErrorProc, and the cursor is reset on the way out.
Imports System.Math
Imports VB = Microsoft.VisualBasic
Partial Public Class fmAP309
    Inherits System.Windows.Forms.Form

#Region "代碼期間統計表"
    Private Sub cmdItemCodeRpt_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdItemCodeRpt.Click

        ' On any error, control jumps to ErrHand, which reports through ErrorProc and then resumes
        ' at ErrExit so the wait cursor is cleared.
        On Error GoTo ErrHand
        Dim rs, rs2 As FitsRS
        Dim vMsg As String
        Dim vFmt, vHeader, s, vTmp, vPrinter As Object
        Dim vItemCode, vItemName As Object
        Dim vTotQty, vTotAmt, vSumQty, vSumAmt As Object
        Dim vDateB, vDateE, vCodeB, vCodeE As Object
        vDateB = txtDateB.Text
        vDateE = txtDateE.Text
        vCodeB = txtCodeB.Text
        vCodeE = txtCodeE.Text

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        Dim frm As New frmVSPBlank                                '預覽報表
        frm.ResetPage(10, "")

        ' If the printer named in settings is not installed, only a message is shown and the
        ' report is still built on the form's current device.
        vPrinter = GetSetting("AP7", "KP", "CPrinter")
        If Not frm.IsPrinterInstalled(CStr(vPrinter)) Then
            vMsg = bmBase._T("帳單印表機未安裝:", "") & vPrinter
            MsgBox(vMsg, MsgBoxStyle.Information)
        Else
            frm.vsp.Device = CStr(vPrinter)
        End If

        With frm.vsp
            .FontName = bmBase._T("細明體", "")
            ' In the strings built below, "#" separates cells and ";" ends a row.
            .TableSep = "#;"
            ' Paper narrower than 8000 units gets a left margin, and wider paper is split into two
            ' columns.
            If .PaperWidth < 8000 Then .MarginLeft = 300 Else .Columns = 2        '窄紙單聯改為中間不空白
            .StartDoc()
            s = _T("代碼期間統計表", "") & FormatFS(vDateB, "YYYYMMDD") & "-" & FormatFS(vDateE, "YYYYMMDD")
            frm.fvHeader = CStr(s)

            '=== Print Title and Header ===
            .FontSize = 16 : .FontBold = True : .TextAlign = VSPrinter8Lib.TextAlignSettings.taCenterBottom
            s = bmBase._T("   代碼期間統計表", "")
            .Paragraph = CStr(s) : frm.AddFGLine(s)
            .FontSize = 11
            .CurrentY += 200 '跳行
            s = _T("期間: ", "") & vDateB & "-" & vDateE
            .Paragraph = CStr(s) : frm.AddFGLine(s)
            .CurrentY += 50 '跳行
            s = _T("代碼: ", "") & vCodeB & "-" & vCodeE
            .Paragraph = CStr(s) : frm.AddFGLine(s)
            If txtItemCodeTblType.Text <> "" Then
                .CurrentY += 50 '跳行
                s = _T("類別: ", "") & txtItemCodeTblType.Text
                .Paragraph = CStr(s) : frm.AddFGLine(s)
            End If


            '=== Print Detail ==============================================================
            .FontSize = 9
            .CurrentY += 200 '跳行
            .LineSpacing = 120 '行距
            .SpaceBefore = 70 '前距
            ' Three columns: item text left-aligned at 2100 wide, then quantity and amount
            ' right-aligned at 650 and 800.
            vFmt = "<2100#>650#>800;"
            vHeader = _T("品項#數量#金額;", "")
            .AddTable(CStr(vFmt), "", CStr(vHeader)) : frm.AddFGLine(vHeader)
            vTotQty = 0
            vTotAmt = 0
            vTmp = "          Where OrderDate >= " & FitsDB.goFC.QuotDate(vDateB)
            vTmp = vTmp & "   AND OrderDate <= " & FitsDB.goFC.QuotDate(vDateE)
            ' Blank item codes are excluded, and the code bounds are inclusive, each applied only
            ' when its box is filled.
            vTmp = vTmp & "   AND ItemCode  <> " & bmBase.QuotStr("", False)
            If vCodeB <> "" Then vTmp = vTmp & "   AND ItemCode >= " & bmBase.QuotStr(CStr(vCodeB), False)
            If vCodeE <> "" Then vTmp = vTmp & "   AND ItemCode <= " & bmBase.QuotStr(CStr(vCodeE), False)
            bmADODB.vSQL = " Select Distinct ItemCode from orderi"
            bmADODB.vSQL = bmADODB.vSQL & vTmp
            bmADODB.vSQL = bmADODB.vSQL & " Order by Itemcode"
            ' This outer set drives the loop, giving one pass per distinct code in code order.
            rs = FitsDB.goFC.Execute(bmADODB.vSQL, 0)
            Do Until rs.EOF
                .TextAlign = VSPrinter8Lib.TextAlignSettings.taCenterBottom
                .FontBold = False
                vItemCode = rs("ItemCode") & ""
                bmADODB.vSQL = "Select ItemCode, ItemName, Sum(i.Qty) as SumQty, Sum(i.Amt) as SumAmt"
                bmADODB.vSQL = bmADODB.vSQL & " From ORDERI i Left Join TblInfo ti On i.TblName = ti.TblName "
                bmADODB.vSQL = bmADODB.vSQL & " Where OrderDate >= " & FitsDB.goFC.QuotDate(vDateB)
                bmADODB.vSQL = bmADODB.vSQL & "   AND OrderDate <= " & FitsDB.goFC.QuotDate(vDateE)
                bmADODB.vSQL = bmADODB.vSQL & "   AND ItemCode = " & bmBase.QuotStr(CStr(vItemCode), False)
                ' With a type given, a row passes if its table has that type or an AreaNo of 90 or
                ' more. Because the test reads TblInfo columns, order rows with no TblInfo match
                ' drop out here.
                If txtItemCodeTblType.Text <> "" Then
                    bmADODB.vSQL = bmADODB.vSQL & " And ( ti.TblType = " & bmBase.QuotStr(txtItemCodeTblType.Text, False)
                    bmADODB.vSQL = bmADODB.vSQL & "  or ti.AreaNo >= 90 ) "
                End If
                bmADODB.vSQL = bmADODB.vSQL & " Group By ItemCode, ItemName"
                bmADODB.vSQL = bmADODB.vSQL & " Order By ItemCode, ItemName"
                ' Grouping also by ItemName means a code with two names returns two rows, and only
                ' the first of them is read below.
                rs2 = FitsDB.goFC.Execute(bmADODB.vSQL, 0)
                If rs2.EOF Then
                    vSumQty = 0
                    vSumAmt = 0
                Else
                    vItemCode = rs2("ItemCode") & ""
                    vItemName = rs2("ItemName") & ""
                    vSumQty = bmBase.ValFS(rs2("SumQty") & "")
                    vSumAmt = bmBase.ValFS(rs2("sumAmt") & "")
                    ' A zero quantity skips the row and the totals together, so an item with
                    ' quantity 0 and amount 50 adds nothing to the grand amount.
                    If vSumQty = 0 Then GoTo skip
                    vTotQty = vTotQty + vSumQty
                    vTotAmt = vTotAmt + vSumAmt
                    s = ""
                    ' When checked, the item code is placed in front of the name in the first
                    ' column.
                    If chkItemCodeTblType.Checked = True Then
                        s = s & vItemCode & vItemName & "#"
                    Else
                        s = s & vItemName & "#"
                    End If
                    s = s & vSumQty & "#"
                    s = s & FormatFS(vSumAmt, gAmtFmt) & ";"
                    .AddTable(CStr(vFmt), CStr(vHeader), CStr(s), "", "", True)
                    frm.AddFGLine(s)
                    rs2.MoveNext()
                End If
skip:
                ' Both the printed path and the skip reach this line, so the outer loop always
                ' advances.
                rs.MoveNext()
            Loop

            '=== Print Footer
            .FontSize = 11
            .FontBold = False
            .CurrentY += 200 '跳行
            ' Grand totals cover only the rows that were printed.
            s = _T("合計總數量: ", "") & vTotQty
            .Paragraph = CStr(s) : frm.AddFGLine(s)
            s = _T("合計總金額: ", "") & FormatFS(vTotAmt, gAmtFmt)
            .Paragraph = CStr(s) : frm.AddFGLine(s)
            .CurrentY += 50 '跳行
            .EndDoc()
        End With

        Me.Cursor = System.Windows.Forms.Cursors.Default
        ' The preview opens modally only after the cursor has been reset.
        frm.ShowDialog() '預覽報表

ErrExit:
        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub

ErrHand:
        ErrorProc("cmdItemCodeRpt")
        Resume ErrExit
        ' Never reached, because Resume ErrExit always leaves first.
        Resume Next
    End Sub
#End Region


End Class
