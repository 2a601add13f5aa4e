' Two button handlers each read ORDERI rows for the date range typed into txtDateB and txtDateE.
' Each builds a report in a new frmPrint's vsp document and copies every printed row into fglist
' and into oPrt through AddFGLine. Each row is a string with "#" between cells and ";" at the end,
' which matches the TableSep set on both vsp and fglist. The return report lists negative
' quantities grouped by date and item, with a subtotal per date. The free-item report lists priced
' rows with zero amount, can be limited to items picked in fmMenuDisp, and looks up each row's
' check amount.
Imports FSCtrl
Imports VB = Microsoft.VisualBasic
Partial Public Class fmAP309
    Inherits System.Windows.Forms.Form

    Private Sub cmdPrintReturn_Click(sender As System.Object, e As System.EventArgs) Handles cmdPrintReturn.Click
        ' Holds the date of the previous row so that a change of date can trigger the subtotal row
        ' before the new date's first item.
        Dim lsOrderDate As Object
        On Error GoTo ErrorHandler
        Dim oPrt As frmPrint
        Dim rs As FitsRS
        Dim lsSQL As String = ""
        Dim tItemName As String = ""
        ' The dates stay as the typed text: they are quoted by QuotDate for the query and printed
        ' exactly as entered.
        Dim tDateB As Object = txtDateB.Text
        Dim tDateE As Object = txtDateE.Text

        oPrt = New frmPrint
        oPrt.ResetPage(15)
        oPrt.fvHeader = _T("單品退菜統計表")
        oPrt.fvProgID = App.EXEName & "R"
        oPrt.vsp.TableSep = "#;"
        ' Using the same separators lets fglist split each "#"-delimited row into cells.
        fglist.ClipSeparators = oPrt.vsp.TableSep
        fglist.Rows = 0
        vSQL = "   SELECT i.OrderDate, i.ItemName "
        vSQL += " , Sum(i.Qty) as SumQty"
        vSQL += "   , Sum(i.Amt) as SumAmt"
        vSQL += "   From ORDERI i "
        ' "1 = 1" lets every later condition begin with AND.
        vSQL += " WHERE 1 = 1 "
        vSQL += "   AND OrderDate >= " & goFC.QuotDate(tDateB)
        vSQL += "   AND OrderDate <= " & goFC.QuotDate(tDateE)
        ' Only negative quantities are kept, so SumQty and SumAmt come out negative; for example,
        ' rows of -1 and -2 for one item on one day give SumQty -3.
        vSQL += "   AND i.Qty < 0 "
        vSQL += " GROUP By i.OrderDate, i.ItemName "
        ' Ordering by date keeps each date's rows together, which the subtotal test in the loop
        ' depends on.
        vSQL += " ORDER BY i.OrderDate, i.ItemName "
        rs = goFC.Execute(vSQL)
        With oPrt.vsp
            .StartDoc()
            '表頭
            .CurrentY = .CurrentY + 200
            .TextAlign = VSPrinter8Lib.TextAlignSettings.taRightBottom '文字置中
            .Paragraph = _T("統計期間") & ": " & tDateB & _T(" 至 ") & tDateE
            oPrt.AddFGLine(_T("統計期間") & ": " & tDateB & _T(" 至 ") & tDateE)
            ' In the grid copy, the label and each date land in separate cells.
            lsSQL = _T("#統計期間:#") & tDateB & _T("#至#") & tDateE
            fglist.AddItem(lsSQL)

            .CurrentY = .CurrentY + 500
            .FontBold = False
            .FontSize = 11
            Dim tParam0 As Object
            Dim tParam1 As Object = _T(" 日期#項目名稱#數量#退菜金額;")

            ' Each column spec starts with an alignment mark (^ centre, < left, > right) followed
            ' by its width.
            tParam0 = "^1500#<2500#>1000#>1500;"
            .AddTable(tParam0, "", tParam1, "", Color.Yellow, True)
            oPrt.AddFGLine(tParam1)
            ' Mid drops the trailing ";" so fglist gets only the cells.
            fglist.AddItem(Mid(tParam1, 1, Len(tParam1) - 1))

            Dim nt As Object = 0
            Dim tSumQty As Object = 0
            Dim tSumAmt As Object = 0
            Do While Not rs.EOF
                ' For rows (D1,A), (D1,B), (D2,A), this fires on the third row and prints D1's
                ' subtotal before D2's first item.
                If nt > 0 And lsOrderDate <> rs("OrderDate") Then
                    lsSQL = ""
                    lsSQL &= "#"
                    lsSQL &= _T("          合計") & ":" & "#"
                    lsSQL &= tSumQty & "#"
                    lsSQL &= tSumAmt & ";"
                    .AddTable(tParam0, tParam1, lsSQL, Color.Yellow, "", True)
                    oPrt.AddFGLine(lsSQL)
                    fglist.AddItem(Mid(lsSQL, 1, Len(lsSQL) - 1))
                    ' The totals restart for the new date, after the subtotal has been written.
                    tSumQty = 0
                    tSumAmt = 0
                End If
                nt = nt + 1
                tItemName = rs("ItemName") & ""
                lsOrderDate = rs("OrderDate")
                ' Appending "" turns a null field into an empty string before ValFS reads it.
                Dim tQty As Object = ValFS(rs("SumQty") & "")
                Dim tAmt As Object = ValFS(rs("SumAmt") & "")
                tSumQty += tQty
                tSumAmt += tAmt

                lsSQL = ""
                lsSQL &= lsOrderDate & "#"
                lsSQL &= tItemName & "#"
                lsSQL &= tQty & "#"
                lsSQL &= tAmt & ";"

                .AddTable(tParam0, tParam1, lsSQL, Color.Yellow, "", True)
                oPrt.AddFGLine(lsSQL)
                fglist.AddItem(Mid(lsSQL, 1, Len(lsSQL) - 1))
                rs.MoveNext()
            Loop

            ' Writes the subtotal for the last date. With no rows, it still prints one total of
            ' zeros.
            lsSQL = ""
            lsSQL &= "#"
            lsSQL &= _T("          合計") & ":" & "#"
            lsSQL &= tSumQty & "#"
            lsSQL &= tSumAmt & ";"
            .AddTable(tParam0, tParam1, lsSQL, Color.Yellow, "", True)
            oPrt.AddFGLine(lsSQL)
            fglist.AddItem(Mid(lsSQL, 1, Len(lsSQL) - 1))

            ' The document must be closed before the preview dialog shows it.
            .EndDoc()
        End With

        oPrt.ShowDialog()

ExitProc:
        On Error Resume Next
        Exit Sub
ErrorHandler:
        ' Reports the error under this handler's name, then leaves through ExitProc.
        ErrorProc("cmdPrintReturn_Click")
        GoTo ExitProc
        Resume Next
    End Sub
    Private Sub cmdPrintFree1_Click(sender As System.Object, e As System.EventArgs) Handles cmdPrintFree1.Click
        On Error GoTo ErrorHandler
        Dim oPrt As frmPrint
        Dim rs, rsCheck As FitsRS
        Dim lsSQL As String = ""
        Dim tCheckAmt2 As Object
        ' CVDate raises an error on text that is not a date, which sends control to ErrorHandler.
        Dim tDateB As Date = CVDate(txtDateB.Text)
        Dim tDateE As Date = CVDate(txtDateE.Text)

        oPrt = New frmPrint
        oPrt.ResetPage(15)
        oPrt.fvHeader = _T("招待明細表") & "_" & FormatFS(tDateE, gCalendar)
        oPrt.fvProgID = App.EXEName & "F1"
        oPrt.vsp.TableSep = "#;"
        fglist.ClipSeparators = oPrt.vsp.TableSep
        fglist.Rows = 0

        Dim lsFilterFSItemList As Object
        lsFilterFSItemList = ""
        ' With the box unticked, or with no selection confirmed in fmMenuDisp, the list stays
        ' empty and no item filter is applied.
        If chkSelectFRitem.Checked Then
            '指定查詢項目 Filter
            If fmMenuDisp.SelectItem() Then
                With fmMenuDisp.fgList
                    ' Rows start at 1. Column 2 of each selected row is quoted by QuotStr and
                    ' joined with commas for the IN clause.
                    For nt As Integer = 1 To .Rows - 1
                        If .IsSelected(nt) = True Then
                            If lsFilterFSItemList = "" Then
                                lsFilterFSItemList = QuotStr(.Item(nt, 2))
                            Else
                                lsFilterFSItemList &= "," & QuotStr(.Item(nt, 2))
                            End If
                        End If
                    Next
                End With
            End If
        End If

        vSQL = "   SELECT i.* "
        vSQL += "   From ORDERI i "
        vSQL += " WHERE 1 = 1 "
        vSQL += "   AND OrderDate >= " & goFC.QuotDate(tDateB)
        vSQL += "   AND OrderDate <= " & goFC.QuotDate(tDateE)
        ' A positive price with a zero amount and a nonzero quantity selects items that were
        ' served without charge.
        vSQL += "   AND i.Price > 0  "
        vSQL += "   AND i.Amt = 0  "
        vSQL += "   AND i.Qty <> 0  "
        If lsFilterFSItemList <> "" Then
            vSQL += "   AND i.Itemname in ( " & lsFilterFSItemList & ")"
        End If
        ' Rows come out grouped by date, then check, then order, so one check's items print
        ' together.
        vSQL += " ORDER BY i.OrderDate, i.RefCheckNo, i.OrderPID, i.ItemName "
        rs = goFC.Execute(vSQL)
        With oPrt.vsp
            .TableSep = "#;"
            .StartDoc()
            '表頭
            .CurrentY = .CurrentY + 200
            .TextAlign = VSPrinter8Lib.TextAlignSettings.taRightBottom '文字置中
            .Paragraph = _T("營業期間") & ": " & FormatFS(tDateB, gCalendar) & _T(" 至 ") & FormatFS(tDateE, gCalendar)
            lsSQL = _T("#統計期間:#") & FormatFS(tDateB, gCalendar) & _T("#至#") & FormatFS(tDateE, gCalendar)
            oPrt.AddFGLine(lsSQL)

            fglist.AddItem(lsSQL)

            .CurrentY = .CurrentY + 200
            .FontBold = False
            .FontSize = 10
            Dim tParam0 As Object
            Dim tParam1 As Object
            Dim nn As Object
            Dim tOrderDate As Object
            Dim tRefCheckNo As Object
            Dim tItemName As Object
            Dim tPrice As Object
            Dim tQty As Object
            Dim tAmt As Object
            Dim tUserID As Object
            Dim tRemark As Object
            Dim tDelMark As Object
            Dim tTblName As Object
            Dim tOrderTime As Object
            Dim tSumQty As Object
            Dim tSumAmt As Object

            tParam0 = "^950#700#<2100#<1300#<850#>950#>600#>800#>950#1100;"
            tParam1 = _T("日期#時間#項目名稱#單號#桌號#帳單金額#數量#金額#點單人#說明;")
            .AddTable(tParam0, "", tParam1, "", Color.Yellow, True)
            oPrt.AddFGLine(tParam1)
            lsSQL = tParam1
            fglist.AddItem(Mid(lsSQL, 1, Len(lsSQL) - 1))
            nn = 0: tSumQty = 0: tSumAmt = 0
            Do While Not rs.EOF
                nn += 1
                tOrderDate = rs("OrderDate") & ""
                tOrderDate = FormatFS(tOrderDate, gCalendar)
                tRefCheckNo = rs("RefCheckNo") & ""
                tItemName = rs("ItemName") & ""
                tTblName = rs("tblName") & ""
                tPrice = ValFS(rs("Price") & "")
                tQty = ValFS(rs("Qty") & "")
                ' The amount is recomputed from price times quantity because the stored Amt is 0;
                ' a price of 120 with a quantity of 2 shows 240.
                tAmt = tPrice * tQty
                tUserID = rs("OrderUserID") & ""
                tOrderTime = rs("ordertime") & ""
                tRemark = rs("Remark") & ""
                tDelMark = rs("DelMark") & ""
                tRemark = tRemark

                ' Runs one lookup per row. A check number not found in OCheck shows 0 in the 帳單金額
                ' column.
                vSQL = "Select CheckAmt from OCheck "
                vSQL &= " Where CheckNo = " & QuotStr(tRefCheckNo)
                rsCheck = goFC.Execute(vSQL)
                If rsCheck.EOF Then
                    tCheckAmt2 = 0
                Else
                    tCheckAmt2 = ValFS(rsCheck("CheckAmt") & "")
                End If
                tSumQty += tQty
                tSumAmt += tAmt

                lsSQL = ""
                ' tOrderDate was already formatted with gCalendar and is formatted again here as
                ' yy-MM-dd.
                lsSQL &= FormatFS(tOrderDate, "yy-MM-dd") & "#"
                ' Keeps the first five characters of the order time.
                lsSQL &= LeftFS(tOrderTime, 5) & "#"
                lsSQL &= tItemName & "#"
                lsSQL &= tRefCheckNo & "#"
                lsSQL &= tTblName & "#"
                lsSQL &= tCheckAmt2 & "#"
                lsSQL &= tQty & "#"
                lsSQL &= tAmt & "#"
                lsSQL &= tUserID & "#"
                lsSQL &= tRemark & ";"
                .AddTable(tParam0, tParam1, lsSQL, Color.Yellow, "", True)
                fglist.AddItem(Mid(lsSQL, 1, Len(lsSQL) - 1))
                oPrt.AddFGLine(lsSQL)

                rs.MoveNext()
            Loop
            If lsFilterFSItemList <> "" Then
                ' Cells split as four blanks, "合計:" under 桌號, a blank under 帳單金額, then the
                ' quantity under 數量 and the amount under 金額.
                lsSQL = ""
                lsSQL &= _T("####合計:") & "##"
                lsSQL &= tSumQty & "#"
                lsSQL &= tSumAmt & "#;"
                .AddTable(tParam0, tParam1, lsSQL, Color.Yellow, "", True)
                fglist.AddItem(Mid(lsSQL, 1, Len(lsSQL) - 1))
                oPrt.AddFGLine(lsSQL)
            Else
                lsSQL = ""
                lsSQL &= _T("####合計:") & "##"
                lsSQL &= tSumQty & "#"
                lsSQL &= tSumAmt & "#;"
                .AddTable(tParam0, tParam1, lsSQL, Color.Yellow, "", True)
                fglist.AddItem(Mid(lsSQL, 1, Len(lsSQL) - 1))
                oPrt.AddFGLine(lsSQL)
            End If

        End With
        ' Ends the document after the With block, before the preview opens.
        oPrt.vsp.EndDoc()

        oPrt.ShowDialog()

ExitProc:
        On Error Resume Next
        Exit Sub
ErrorHandler:
        ' Reports the error under this handler's name, then leaves through ExitProc.
        ErrorProc("cmdPrintFree1_Click")
        GoTo ExitProc
        Resume Next
    End Sub

End Class
