' Two button handlers build printed reports on a VSPrinter preview form, and every printed line is
' also passed to AddFGLine with the same # separated text. The return check list finds OrderI rows
' with negative quantity, grouped by date, check number, PID and item. For each group it looks up
' the latest order time and the bill time in OCheck, then prints all of that group's rows with
' repeated date, check and PID cells left blank. The transfer list prints one block per item that
' has 轉入 or 轉出 rows in prodi, listing its dated movements. Both read the range from txtDateB and
' txtDateE and pass runtime errors to ErrorProc.
Partial Public Class fmAP309
    Inherits System.Windows.Forms.Form

    '退菜檢查表
    Private Sub cmdReturnList_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdReturnList.Click
        ' Any runtime error jumps to EEEE, which logs through ErrorProc and leaves through
        ' EXITSUB.
        On Error GoTo EEEE

        Dim frm As frmPrint, vsp As AxVSPrinter8Lib.AxVSPrinter, rs1 As FitsRS, rs As FitsRS, rs2 As FitsRS
        Dim vlblMsg As String = "", vDiffTime As String = ""
        ' vCpNo first holds the grid copy of the period line and is then reused as each row's
        ' text. vCpB, vChNo and vCpNoB hold the previous row's date, check and PID. They start
        ' unassigned, and an unassigned Object compares equal to "", so the first row prints all
        ' three.
        Dim vDelTime, vDate, vDateB, vDateE, vChNo, vChNoB, vCpNo, vCpNoB, vCpB As Object
        Dim vFSAmt As Object, vFSQty As Object
        Dim vBillTime As Object, vReturnTime As Object, vOrderTime As Object
        Dim vItem As Object, vPID As Object, vReason As Object, vUser As Object
        Dim vFmt As Object, vHeader As Object

        ' The dates stay as the raw box text and go straight into QuotDate, unlike cmdProdIOlist,
        ' which parses them with CVDate.
        vDateB = (txtDateB.Text)
        vDateE = (txtDateE.Text)

        '開啟表單
        frm = New frmPrint : frm.ResetPage(9) : frm.fvHeader = _T("退菜檢查表(2)") '表單名
        frm.fvProgID = App.EXEName + "R2"
        ' # separates cells and ; ends a row in every AddTable string below, so row text must not
        ' contain these characters.
        frm.vsp.TableSep = "#;"
        vsp = frm.vsp

        With vsp
            .StartDoc()                             '開始列印

            .CurrentY = .CurrentY + 200
            .TextAlign = VSPrinter8Lib.TextAlignSettings.taRightBottom
            .Paragraph = _T("統計期間") & ": " & vDateB & _T(" 至 ") & vDateE
            vCpNo = _T("#統計期間:#") & vDateB & _T("#至#") & vDateE
            frm.AddFGLine(vCpNo)
            .CurrentY = .CurrentY + 500

            .FontBold = False : .FontSize = 10 '設定字體大小
            ' Each cell spec is an alignment mark (^ centre, < left, > right) and a width, giving
            ' ten columns that match the ten header names.
            vFmt = "^1200#<1400#^650#<950#<2000#>550#>650#^650#<1200#<1500;" '欄寬
            vHeader = _T(" 日期#帳單號#收款#桌次#項目名稱#數量#金額#時間#原因#人員")
            .AddTable(vFmt, "", vHeader, "", Color.Yellow, True)
            frm.AddFGLine(vHeader)

            '開始第一層跑迴圈
            vSQL = "Select OrderDate , RefCheckNo , OrderPID , ItemName , Max(FileDate) as ReturnTime " & _
                   "From OrderI "
            ' Qty < 0 selects return rows. Grouping gives one record per returned item per check,
            ' and ReturnTime is its latest return FileDate.
            vSQL = vSQL & " Where orderDate >= " & goFC.QuotDate(vDateB)
            vSQL = vSQL & "   And OrderDate <= " & goFC.QuotDate(vDateE)
            vSQL = vSQL & "   And Qty < 0 "
            vSQL = vSQL & " Group by OrderDate , RefCheckNo , OrderPID , ItemName "
            vSQL = vSQL & " Order by OrderDate , RefCheckNo , OrderPID , ItemName "
            rs = goFC.Execute(vSQL)

            If rs.EOF Then
                vlblMsg = _T("沒有退菜記錄")
                DisplblMsg(lblMsg, vlblMsg)
            Else
                Do While Not rs.EOF '第一層
                    vChNoB = rs("RefCheckNo") & "" : vDate = rs("OrderDate") & ""
                    vReturnTime = rs("ReturnTime") & ""
                    vItem = rs("ItemName") & "" : vPID = rs("OrderPID") & ""
                    ' Takes the latest positive-quantity FileDate under the same four keys, which
                    ' is when the item was ordered.
                    vSQL = "Select max(FileDate) as OrderTime From OrderI "
                    vSQL = vSQL & " Where OrderDate = " & goFC.QuotDate(vDate)
                    vSQL = vSQL & "   And RefCheckNo = " & QuotStr(vChNoB)
                    vSQL = vSQL & "   And OrderPID = " & QuotStr(vPID)
                    vSQL = vSQL & "   And ItemName = " & QuotStr(vItem)
                    vSQL = vSQL & "   And Qty > 0 "
                    rs1 = goFC.Execute(vSQL)
                    If rs1.EOF = False Then
                        vOrderTime = rs1("ordertime") & ""
                        If vOrderTime <> "" And vReturnTime <> "" Then
                            ' DateDiff with "n" counts whole minutes from order time to return
                            ' time, and is computed only when both times are present.
                            vDiffTime = DateDiff("n", vOrderTime, vReturnTime)
                        End If
                    End If
                    ' No Qty filter here, so the group's order and return rows are both printed.
                    ' No ORDER BY is given, so their order comes from the database.
                    vSQL = "Select Qty , Amt , FileDate , remark , OrderUserID  From OrderI "
                    vSQL = vSQL & " Where OrderDate = " & goFC.QuotDate(vDate)
                    vSQL = vSQL & "   And RefCheckNo = " & QuotStr(vChNoB)
                    vSQL = vSQL & "   And OrderPID = " & QuotStr(vPID)
                    vSQL = vSQL & "   And ItemName = " & QuotStr(vItem)
                    rs1 = goFC.Execute(vSQL)

                    Do While Not rs1.EOF '第二層
                        vFSQty = ValFS(rs1("Qty") & "") : vFSAmt = ValFS(rs1("Amt") & "")
                        vDelTime = rs1("FileDate") & ""
                        vReason = rs1("Remark") & "" : vUser = rs1("OrderUserID") & ""
                        ' The bill time is looked up again for every detail row. An empty check
                        ' number or a missing OCheck row leaves the bill-time cell empty.
                        If vChNoB <> "" Then
                            vSQL = "Select BillTime From OCheck "
                            vSQL = vSQL & " Where CheckNo = " & QuotStr(vChNoB)
                            rs2 = goFC.Execute(vSQL)
                            If rs2.EOF Then
                                vBillTime = ""
                            Else
                                vBillTime = rs2("BillTime") & ""
                            End If
                        Else
                            vBillTime = ""
                        End If
                        ' The date cell is printed only when it differs from the previous row.
                        ' Example: a second row with the same date and check starts "#" then "##",
                        ' leaving date, check and bill time blank.
                        If vCpB = "" Or vCpB <> vDate Then
                            vCpNo = vDate & "#"
                        Else
                            vCpNo = "#"
                        End If
                        If vChNo = "" Or vChNo <> vChNoB Then
                            vCpNo = vCpNo & vChNoB & "#" & vBillTime & "#"
                        Else
                            vCpNo = vCpNo & "##"
                        End If
                        ' The PID is blanked only when it equals the previous row's PID, even if
                        ' the check number changed.
                        If vCpNoB = "" Or vCpNoB <> vPID Then
                            vCpNo = vCpNo & vPID & "#"
                        Else
                            vCpNo = vCpNo & "#"
                        End If
                        vCpNo = vCpNo & vItem & "#"
                        vCpNo = vCpNo & vFSQty & "#"
                        vCpNo = vCpNo & vFSAmt & "#"
                        ' Only hours and minutes of the row's own FileDate are shown in the time
                        ' column.
                        vCpNo = vCpNo & FormatFS(vDelTime, "HH:mm") & "#"
                        vCpNo = vCpNo & vReason & "#"
                        vCpNo = vCpNo & vUser

                        .AddTable(vFmt, vHeader, vCpNo, Color.Yellow, "", True)
                        frm.AddFGLine(vCpNo)
                        ' The previous-row keys carry across outer groups, so blanking also
                        ' applies between consecutive groups.
                        vCpNoB = vPID : vCpB = vDate : vChNo = vChNoB
                        rs1.MoveNext()
                    Loop '第二層結束
                    rs.MoveNext()
                Loop '第一層結束
                ' These steps run only when returns exist. With none, only the message label is
                ' set and the preview is not shown.
                .EndDoc()
                vsp = Nothing
                frm.ShowDialog() '不收MESSAGE
            End If
        End With
EXITSUB:
        ' Errors are ignored from here so that leaving cannot re-enter the handler.
        On Error Resume Next
        Return
EEEE: '錯誤處理
        ErrorProc("cmdReturnList_Click")
        GoTo EXITSUB
        Resume Next
    End Sub

    '轉入&轉出明細表
    Private Sub cmdProdIOlist_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmdProdIOlist.Click
        On Error GoTo EEEE
        Dim frm As frmVSPBlank, rs As FitsRS, rs2 As FitsRS
        Dim vTmp, vPrinter As Object
        Dim vDateB, vDateE, vDate, vItem As Object
        Dim vOPQty, vOPPC, vOPRM, vOPDate As Object
        Dim vDetailFormat As Object
        Dim vTitleFormat As Object
        ' CVDate raises an error on unparsable box text, which sends control to EEEE before any
        ' form is opened.
        vDateB = CVDate(txtDateB.Text) : vDateE = CVDate(txtDateE.Text) : vDate = CVDate(vDateB)
        '開啟表單
        Cursor = Cursors.WaitCursor : DoEvents()
        frm = New frmVSPBlank

        ' The saved AP7/KP/CPrinter setting is applied first, and a non-empty txtPrinter then
        ' overrides it. Each is used only if IsPrinterInstalled confirms it.
        vPrinter = GetSetting("AP7", "KP", "CPrinter", "")
        If vPrinter <> "" Then
            If frm.IsPrinterInstalled(vPrinter) = True Then '偵測印表機
                frm.vsp.Device = vPrinter
            End If
        End If
        If txtPrinter.Text <> "" Then
            vPrinter = txtPrinter.Text()
            If frm.IsPrinterInstalled(vPrinter) = True Then '偵測印表機
                frm.vsp.Device = vPrinter
            End If
        End If

        frm.fvHeader = _T("轉出/轉入明細表")
        frm.fvProgID = App.EXEName + "_ProdIOlist"
        frm.ResetPage(10)

        With frm.vsp
            .MarginLeft = 500
            .MarginRight = 500
            .StartDoc() : .TableSep = "#;"
            ' Pages wider than 5000 get two columns, a larger font and wider cells. The column
            ' widths sum to 1520+550+1400+550 = 4020 here and 1450+550+1300+550 = 3850 on narrow
            ' pages, each matching its title format (3470+550, 3300+550).
            If .PageWidth > 5000 Then
                .Columns = 2 : .FontSize = 11 : .FontBold = True : .TextAlign = VSPrinter8Lib.TextAlignSettings.taLeftTop
                .Paragraph = _T("    轉出/轉入明細表")
                .Paragraph = _T("店名") & ": " & gStoreID
                vTmp = _T("店名") & ": " & gStoreID
                frm.AddFGLine(vTmp)
                .Paragraph = _T("期間") & ": " & vDateB & "-" & vDateE
                ' The grid copy formats the dates with gCalendar, while the printed paragraph uses
                ' the parsed values as they stand.
                vTmp = _T("期間") & ": " & Format(vDateB, gCalendar) & "-" & Format(vDateE, gCalendar)
                frm.AddFGLine(vTmp)
                .FontSize = 10 : .FontBold = False
                vDetailFormat = "^1520#^550#<1400#>550;"
                vTitleFormat = "<3470#550;"
            Else
                .FontSize = 10 : .FontBold = True
                .Paragraph = _T("轉出/轉入明細表")
                .Paragraph = _T("店名") & ": " & gStoreID
                frm.AddFGLine(_T("店名") & ": " & gStoreID)
                .Paragraph = _T("期間") & ": " & vDateB
                .Paragraph = "       - " & vDateE
                frm.AddFGLine(_T("期間") & ": " & Format(vDateB, gCalendar) & "- " & Format(vDateE, gCalendar))
                .FontSize = 9 : .FontBold = False
                .Columns = 1
                vDetailFormat = "^1450#^550#<1300#>550;"
                vTitleFormat = "<3300#550;"
                .TextAlign = VSPrinter8Lib.TextAlignSettings.taRightBottom
            End If
            .CurrentY = .CurrentY + 100
            frm.AddFGLine("")
            '先查有那些轉入轉出項目
            vSQL = "select distinct itemname from prodi "
            vSQL = vSQL & " where OPDate >= " & goFC.QuotDate(vDateB)
            vSQL = vSQL & "   and OPDate <= " & goFC.QuotDate(vDateE)
            vSQL = vSQL & "    and ( PriceCap = " & QuotStr(_T("轉入")) & " or pricecap = " & QuotStr(_T("轉出")) & ")"
            vSQL = vSQL & " order by itemname "
            rs = goFC.Execute(vSQL)
            Do While Not rs.EOF
                vItem = rs("ItemName") & ""
                ' The item's title row, with the item name and a quantity label, printed in the
                ' two-cell title format.
                vTmp = vItem & _T("#數量;")
                .AddTable(vTitleFormat, "", vTmp, "", "", True)
                frm.AddFGLine(vTmp)
                ' Movements are ordered by date, then by PriceCap, so transfers in and out on the
                ' same day sit together.
                vSQL = "select OPDate,PriceCap, Remark , qty  from prodi "
                vSQL = vSQL & " where OPDate >= " & goFC.QuotDate(vDateB)
                vSQL = vSQL & "   and OPDate <= " & goFC.QuotDate(vDateE)
                vSQL = vSQL & "   and itemname = " & QuotStr(vItem)
                vSQL = vSQL & "    and ( PriceCap = " & QuotStr(_T("轉入")) & " or pricecap = " & QuotStr(_T("轉出")) & ")"
                vSQL = vSQL & " order by opdate , pricecap "
                rs2 = goFC.Execute(vSQL)

                If rs2.EOF = True Then
                Else
                    Do While Not rs2.EOF
                        ' The date is normalised to YYYY/MM/DD and then reformatted with gCalendar
                        ' for display.
                        vOPDate = FormatFS(rs2("OPDate") & "", "YYYY/MM/DD")
                        vOPPC = rs2("PriceCap") & ""
                        vOPQty = ValFS(rs2("Qty") & "")
                        vOPRM = rs2("Remark") & ""
                        vTmp = FormatFS(vOPDate, gCalendar) & "#"
                        vTmp = vTmp & vOPPC & "#"
                        vTmp = vTmp & vOPRM & "#"
                        vTmp = vTmp & vOPQty & ";"
                        .AddTable(vDetailFormat, "", vTmp, "", "", True)
                        frm.AddFGLine(vTmp)
                        rs2.MoveNext()
                    Loop
                End If
                rs.MoveNext()
                ' Checked after MoveNext, so an empty separator row goes between item blocks but
                ' not after the last one.
                If rs.EOF = False Then
                    .AddTable(vDetailFormat, "", "###;", "", "", True)
                    frm.AddFGLine("###;")
                End If
            Loop
            ' Single-column layout is restored before the document is closed.
            .Columns = 1
            .EndDoc()
        End With

        Cursor = Cursors.Default
        frm.ShowDialog()
999:    On Error Resume Next
        Cursor = Cursors.Default : Return
EEEE:   ErrorProc("cmdProdIOlist_Click")
        GoTo 999
        Resume Next
    End Sub

End Class
