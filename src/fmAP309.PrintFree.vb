' Builds two reports for the date range typed into txtDateB and txtDateE from the ORDERI
' order-item table. One handler lists each complimentary or returned item row by row, and the
' other totals complimentary quantity and amount per day and item, with day subtotals and a grand
' total. Both handlers create a frmPrint and open its VSPrinter document. They then add a header
' row and one '#'-separated, ';'-terminated row per record through AddTable, copy every row into
' fr with AddFGLine, call EndDoc and show the form modally. Any error jumps to a handler that
' calls ErrorProc and returns without showing the report.
Imports VB = Microsoft.VisualBasic      'Ver 2016.0620
Imports System.Windows.Forms.Button
Imports ADODB, BaseFunc, DBCs
Imports AxVSPrinter8Lib, VSPrinter8Lib

Partial Public Class fmAP309
    Inherits System.Windows.Forms.Form

    Private Sub cmdDelMarkList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdDelMarkList.Click
        On Error GoTo ErrorHandler

        Dim mrs As FitsRS
        Dim mStr As String = ""
        Dim vKPort As String = ""
        Dim fTblName As String
        Dim fDateB As Object = txtDateB.Text
        Dim fDateE As Object = txtDateE.Text
        Dim fCol, fColTB, fColUT, fColP, mQty, mAmt, mQtys, vPriceCap, fColItem, vDelMark
        Dim mS1, mS2, mAmts, fColTime, fColU

        Dim fr As New frmPrint
        fr.ResetPage(9)
        fr.fvHeader = _T("招待退菜明細表")
        fr.fvProgID = App.EXEName & "FR"
        fr.vsp.TableSep = "#;"

        ' Selects rows that are complimentary (positive price with zero amount) or returned
        ' (negative quantity), excluding zero quantities, ordered by order date and then file
        ' date.
        vSQL = "   SELECT i.* "
        vSQL += "   From ORDERI i "
        vSQL += " WHERE 1 = 1 "
        vSQL &= "   AND OrderDate >= " & goFC.QuotDate(fDateB)
        vSQL &= "   AND OrderDate <= " & goFC.QuotDate(fDateE)
        vSQL &= "   AND ( ( i.Price > 0 and i.amt = 0 ) or Qty < 0 )  "
        vSQL &= "   AND Qty <> 0 "
        vSQL &= " ORDER BY i.OrderDate, i.FileDate "
        mrs = goFC.Execute(vSQL)

        ' An empty result only shows a message; the document is still built and shown, holding
        ' just the period line and the header row.
        If mrs.EOF Then
            mStr = _T("沒有查詢到資料")
            DisplblMsg(lblMsg, mStr)
        End If

        With fr.vsp
            .StartDoc()
            .CurrentY = .CurrentY + 200
            .TextAlign = taCenterTop
            .Paragraph = _T("營業期間") & ": " & fDateB & _T(" 至 ") & fDateE
            fr.AddFGLine(_T("營業期間") & ": " & fDateB & _T(" 至 ") & fDateE)
            .CurrentY = .CurrentY + 500
            .FontBold = False
            .FontSize = 11

            ' In this VSPrinter format string, ^ centres a column, < left-aligns it and >
            ' right-aligns it, and each number is a column width in twips; its eight columns match
            ' the eight captions in mS1.
            mStr = "^900#1100#<2400#<1500#<1000#>650#>1000#1500;"   '列印用頁寬
            mS1 = _T("日期#時間#項目名稱#單號#桌號#數量#點單人#說明;")
            .AddTable(mStr, , mS1, , Color.Yellow)
            fr.AddFGLine(mS1)
            fCol = 0
            mQtys = 0
            mAmts = 0
            Do While Not mrs.EOF
                fCol = fCol + 1
                fColTB = mrs("OrderDate") & ""
                fColP = mrs("RefCheckNo") & ""
                vPriceCap = mrs("PriceCap") & ""
                fColItem = mrs("ItemName") & ""
                fTblName = mrs("tblName") & ""
                mQty = ValFS(mrs("Qty") & "")
                mAmt = ValFS(mrs("Amt") & "")
                fColUT = mrs("OrderUserID") & ""
                fColTime = mrs("ordertime") & ""
                fColU = mrs("Remark") & ""
                vKPort = mrs("KPort") & ""
                vDelMark = mrs("DelMark") & ""
                ' mQty holds the quantity, not the price. A negative value marks a returned
                ' item.
                If mQty < 0 Then
                    fColU = _T("退") & ":" & fColU
                    ' The kitchen-port value is appended only for returned rows whose KPort equals
                    ' the 補單 tag.
                    If vKPort = _T("補單") Then
                        fColU = fColU & "-" & vKPort
                    End If
                Else
                    ' Non-returned rows try a FREETYPE code lookup on DelMark with fColU; when the
                    ' lookup reports False, the remark gets the complimentary prefix instead.
                    If Not GetCodeDscp("FREETYPE", vDelMark, fColU) Then
                        fColU = _T("招待") & ":" & fColU
                    End If
                    ' A DelMark that is numerically above zero is appended after a return tag; for
                    ' example, DelMark "2" adds "/退:2" to the remark.
                    If ValFS(vDelMark) > 0 Then
                        fColU = fColU & _T("/退:") & vDelMark
                    End If
                End If
                mQtys += mQty
                mAmts += mAmt
                mS2 = ""
                mS2 = mS2 & FormatFS(fColTB, "MM-DD") & "#"
                mS2 = mS2 & fColTime & "#"
                ' A price caption is attached to the item name; for example, ItemName "Tea" with
                ' PriceCap "L" prints "Tea-L".
                If vPriceCap <> "" Then
                    fColItem = fColItem & "-" & vPriceCap
                End If
                mS2 = mS2 & fColItem & "#"
                mS2 = mS2 & fColP & "#"
                mS2 = mS2 & fTblName & "#"
                mS2 = mS2 & mQty & "#"
                mS2 = mS2 & fColUT & "#"
                mS2 = mS2 & fColU & ";"

                .AddTable(mStr, mS1, mS2, Color.Yellow, , True)
                fr.AddFGLine(mS2)

                mrs.MoveNext()
            Loop
        End With

        ' EndDoc closes the document before ShowDialog so the form receives the finished report.
        fr.vsp.EndDoc()
        fr.ShowDialog()
        On Error Resume Next
        Exit Sub
ErrorHandler:
        Call ErrorProc("cmdDelMarkList_Click")
        ' The report ends at its first error; it is not shown.
        Exit Sub
    End Sub

    Private Sub cmdPrintFree_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrintFree.Click
        On Error GoTo ErrorHandler

        Dim mrs As FitsRS
        Dim mStr As String = ""
        ' The text boxes are converted to dates here, so an unparseable date reaches ErrorHandler
        ' before any query runs.
        Dim fDateB As Date = CVDate(txtDateB.Text)
        Dim fDateE As Date = CVDate(txtDateE.Text)
        Dim fCol0, fCol, mS2 As Object
        Dim fColDate, fColDscp, fColQty, fColAmt, mDayQty, mAmt2 As Object
        Dim mAmtTotal As Object

        Dim fr As New frmPrint
        fr.ResetPage(20)
        fr.fvHeader = _T("招待統計表")
        fr.fvProgID = App.EXEName & "F"
        fr.vsp.TableSep = "#;"

        ' The grid uses the same "#;" separators, so each row string splits into fglist columns;
        ' setting Rows to 0 clears rows left from an earlier run.
        fglist.ClipSeparators = fr.vsp.TableSep
        fglist.Rows = 0

        ' Yields one row per date and item over lines with nonzero price, zero amount and nonzero
        ' quantity; SumAmt is price times quantity, so price 50 with quantities 2 and 1 gives
        ' SumQty 3 and SumAmt 150.
        vSQL = "   SELECT i.OrderDate, i.ItemName "
        vSQL += " , Sum(i.Qty) as SumQty"
        vSQL += "   , Sum(i.Price * i.Qty) as SumAmt"
        vSQL += "   From ORDERI i "
        vSQL += " WHERE 1 = 1 "
        vSQL &= "   AND OrderDate >= " & goFC.QuotDate(fDateB)
        vSQL &= "   AND OrderDate <= " & goFC.QuotDate(fDateE)
        vSQL += "   AND i.Price <> 0  "
        vSQL += "   AND i.Amt = 0  "
        vSQL += "   AND i.Qty <> 0  "
        vSQL += " GROUP By i.OrderDate, i.ItemName "
        vSQL += " ORDER BY i.OrderDate, i.ItemName "
        mrs = goFC.Execute(vSQL)

        With fr.vsp
            .StartDoc()
            .CurrentY = .CurrentY + 200
            .TextAlign = taCenterTop
            .Paragraph = _T("統計期間") & ": " & FormatFS(fDateB, gCalendar) & _T(" 至 ") & FormatFS(fDateE, gCalendar)
            ' The leading '#' leaves the first grid column empty, so the period text starts in the
            ' second column.
            fCol = _T("#統計期間:#") & FormatFS(fDateB, gCalendar) & _T("#至#") & FormatFS(fDateE, gCalendar)
            fglist.AddItem(fCol)
            fr.AddFGLine(fCol)
            .CurrentY = .CurrentY + 500
            .FontBold = False
            .FontSize = 11

            mStr = "^1500#<4000#>1000#>1500;"   '列印用頁寬
            mS2 = _T(" 日期#項目名稱#數量#招待金額;")
            .AddTable(mStr, , mS2, , Color.Yellow, True)
            fCol = mS2
            ' Mid drops the trailing ';' before the row goes into the grid; every later AddItem of
            ' a table row does the same.
            fglist.AddItem(Mid(fCol, 1, Len(fCol) - 1))
            fr.AddFGLine(mS2)
            fCol0 = 0
            mDayQty = 0
            mAmt2 = 0
            mAmtTotal = 0
            Do While Not mrs.EOF
                ' 小計
                If fCol0 > 0 And Not (CVDate(fColDate) = CDate(mrs("OrderDate"))) Then
                    ' Reached when a previous row exists and the current row's date differs; with
                    ' rows (day1,A,2,100), (day1,B,1,50) and (day2,A,3,150), the third row first
                    ' emits a day1 subtotal of 3 and 150, and then resets both day totals.
                    fCol = ""
                    fCol = fCol & "#"
                    fCol = fCol & _T("          合計") & ":" & "#"
                    fCol = fCol & mDayQty & "#"
                    fCol = fCol & mAmt2 & ";"
                    .AddTable(mStr, mS2, fCol, Color.Yellow, Color.Yellow, True)
                    fglist.AddItem(Mid(fCol, 1, Len(fCol) - 1))
                    fr.AddFGLine(fCol)

                    mDayQty = 0
                    mAmt2 = 0
                End If
                ' fCol0 counts processed rows and is only used to skip the subtotal check before
                ' the first row.
                fCol0 = fCol0 + 1
                fColDscp = mrs("ItemName") & ""
                fColDate = mrs("OrderDate") & ""
                ' The date is kept in gCalendar form for printing; the next iteration converts it
                ' back with CVDate to compare it against the following row.
                fColDate = FormatFS(fColDate, gCalendar)
                fColQty = ValFS(mrs("SumQty") & "")
                fColAmt = ValFS(mrs("SumAmt") & "")

                ' mDayQty is the day's quantity subtotal and mAmt2 the day's amount subtotal. Both
                ' are cleared at each date change.
                mDayQty = mDayQty + fColQty
                mAmt2 = mAmt2 + fColAmt
                ' mAmtTotal is never reset inside the loop and becomes the grand total; in the
                ' example above it ends at 300.
                mAmtTotal = mAmtTotal + fColAmt
                fCol = ""
                fCol = fCol & fColDate & "#"
                fCol = fCol & fColDscp & "#"
                fCol = fCol & fColQty & "#"
                fCol = fCol & fColAmt & ";"

                .AddTable(mStr, mS2, fCol, Color.Yellow, , True)
                fglist.AddItem(Mid(fCol, 1, Len(fCol) - 1))
                fr.AddFGLine(fCol)
                mrs.MoveNext()
            Loop
            ' 小計
            fCol = ""
            ' After the loop, this writes the subtotal of the last date, 3 and 150 in the example;
            ' with no rows it prints zeros.
            fCol = fCol & "#"
            fCol = fCol & _T("         小計") & ":" & "#"
            fCol = fCol & mDayQty & "#"
            fCol = fCol & mAmt2 & ";"
            .AddTable(mStr, mS2, fCol, , , True)
            fglist.AddItem(Mid(fCol, 1, Len(fCol) - 1))
            fr.AddFGLine(fCol)

            .Paragraph = ""
            .FontBold = True
            .FontSize = 14
            ' The grand total is formatted with thousands separators, so 12345 becomes "12,345";
            ' this line goes to fglist and fr but is not added to the VSPrinter table.
            fCol = _T("# 招待金額總合計:#") & FormatFS(mAmtTotal, "#,##0")
            fglist.AddItem(fCol)
            fr.AddFGLine(fCol)

            .EndDoc()
        End With

        fr.ShowDialog()
        On Error Resume Next
        Exit Sub
ErrorHandler:
        Call ErrorProc("cmdPrintFree_Click")
        Exit Sub
    End Sub

End Class
