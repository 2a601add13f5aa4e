' Builds two printed reports of returned order items from the OrderI table for the date range in
' txtDateB and txtDateE. Each report is shown in a frmVSPBlank preview dialog. Each handler picks
' a printer, opens a document on frm.vsp and runs grouped SQL through goFC.Execute. Every row goes
' out twice with the same '#'-separated text: once as a table row on the printer and once through
' frm.AddFGLine. The first report lists returns per order user and remark, with per-user subtotals
' and a grand total; the second gives one overall total and breaks it down by date, by order user
' and by remark, with each line's share of that total.
Imports C1.Win.C1FlexGrid
Imports ADODB

Partial Public Class fmAP309
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rows are grouped by OrderUserID, then Remark. A control break on the user ID inserts a
    ''' subtotal row whenever the ID changes, so the SQL ordering must match the grouping. The dates
    ''' are not checked here; they go straight into the query.
    ''' </summary>
    Private Sub cmdReturnRptUserID_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdReturnRptUserID.Click
        On Error GoTo ErrHand
        ' 点单人员退单明细表
        Dim frm As frmVSPBlank
        Dim vRs As FitsRS
        Dim vWidth As Object
        Dim vTitle As Object
        Dim vStr As String = ""
        Dim vCPrinter As Object
        Dim vDateB As Object = txtDateB.Text
        Dim vDateE As Object = txtDateE.Text
        Dim vUserID As Object
        Dim vItemAmt As Object
        Dim vTotUserAmt As Object
        Dim vTotAmt As Object
        Dim vTmpUserID As Object
        Dim vRemark As Object

        frm = New frmVSPBlank
        ' The printer name comes from the saved AP7/KP/CPrinter setting. If that name is empty or
        ' not installed, the document stays on the preview's current device.
        vCPrinter = GetSetting("AP7", "KP", "CPrinter", "")
        If frm.IsPrinterInstalled(vCPrinter) Then
            frm.vsp.Device = vCPrinter
        Else
            ' Error, why ?
        End If
        frm.ResetPage(10, "")

        frm.fvHeader = _T("點單人員退菜統計表", "")

        With frm.vsp
            .MarginLeft = 300
            .MarginRight = 300
            .PhysicalPage = False
            .StartDoc()
            ' Wide pages are split into two columns.
            If .PageWidth > 5000 Then .Columns = 2
            .FontSize = 12
            .FontBold = True
            .TextAlign = VSPrinter8Lib.TextAlignSettings.taRightBottom
            .Paragraph = _T("點單人員退菜統計表", "")
            .CurrentY += 150
            frm.AddFGLine(_T("點單人員退菜統計表", ""))

            .FontSize = 9
            .FontBold = False
            .TextAlign = VSPrinter8Lib.TextAlignSettings.taLeftBottom
            .Paragraph = _T("統計期間", "") & ": " & vDateB & _T(" 至 ", "") & vDateE
            .CurrentY += 150
            frm.AddFGLine(_T("統計期間", "") & ": " & vDateB & _T(" 至 ", "") & vDateE)

            .LineSpacing = 120
            .SpaceBefore = 50
            ' Cells are split on '#' and rows end with ';', so every row string built below must
            ' follow that layout and contain exactly three cells.
            .TableSep = "#;"
            ' '点单人员 类别 退单金额
            .FontBold = False
            .FontSize = 10
            ' Three columns (user, remark, amount); the leading < and > set left or right
            ' alignment.
            vWidth = "<1100#<1500#>950;"
            vTitle = _T("點單人員#類別#退單金額;", "")
            .AddTable(vWidth, "", vTitle, "", Color.Yellow, True)
            frm.AddFGLine(vTitle)
            ' Only lines with a positive price, a negative amount and a negative quantity count as
            ' returns here, so SumAmt is a negative total per user and remark.
            vSQL = "select  OrderUserID, Remark , sum(Qty) as SumQty , sum(qty * price) as SumAmt from orderi "
            vSQL &= " where OrderDate >= " & goFC.QuotDate(vDateB)
            vSQL &= " AND OrderDate <= " & goFC.QuotDate(vDateE)
            vSQL &= " And ( Price > 0 And Amt < 0 ) "
            vSQL &= " And Qty < 0 "
            vSQL &= " Group by OrderUserID, Remark"
            vSQL &= " Order by OrderUserID, Remark"
            vRs = goFC.Execute(vSQL, 0)
            ' '_XX_' is a sentinel meaning no user has been seen yet. It must not equal a real
            ' OrderUserID, or that user's subtotal would never be printed.
            vTmpUserID = "_XX_"
            While Not vRs.EOF
                vUserID = vRs("OrderUserID") & ""
                vRemark = vRs("Remark") & ""
                vItemAmt = ValFS(vRs("SumAmt") & "")

                ' For rows (A,r1), (A,r2), (B,r1): the first row only records A as the current
                ' user, the third row prints A's subtotal before starting B, and B's subtotal is
                ' printed after the loop.
                If vUserID <> vTmpUserID Then
                    If vTmpUserID <> "_XX_" Then
                        vStr = "" & _T("#合計#", "")
                        vStr &= FormatFS(vTotUserAmt, gAmtFmt) & ";"
                        .AddTable(vWidth, vTitle, vStr, Color.Yellow, "", True)
                        frm.AddFGLine(vStr)
                        vTmpUserID = vUserID
                    Else
                        vTmpUserID = vUserID
                    End If
                    ' The per-user total restarts at zero for each new user, while vTotAmt keeps
                    ' accumulating across all users for the grand total.
                    vTotUserAmt = 0
                    vStr = vUserID & "#"
                Else
                    ' Every detail row repeats the user ID, not only the first row of a group.
                    vStr = vUserID & "#"
                End If
                vTotUserAmt += vItemAmt
                vTotAmt += vItemAmt
                vStr &= vRemark & "#"
                vStr &= FormatFS(vItemAmt, gAmtFmt) & ";"
                .AddTable(vWidth, vTitle, vStr, Color.Yellow, "", True)
                frm.AddFGLine(vStr)
                vRs.MoveNext()
            End While
            ' The last member's subtotal, as no later change of ID prints it.
            If vTmpUserID <> "_XX_" Then
                vStr = "" & _T("#合計#", "")
                vStr &= FormatFS(vTotUserAmt, gAmtFmt) & ";"
                .AddTable(vWidth, vTitle, vStr, Color.Yellow, "", True)
                frm.AddFGLine(vStr)
            End If

            ' Grand total across every user, with an empty middle cell to keep the three-column
            ' layout.
            vStr = _T("合計", "") & ":#"
            vStr &= "" & "#"
            vStr &= FormatFS(ValFS(vTotAmt), gAmtFmt) & ";"
            .AddTable(vWidth, vTitle, vStr, Color.Yellow, "", True)
            .CurrentY += 200
            frm.AddFGLine(vStr)
            .EndDoc()
        End With

        ' The preview is modal, so the handler returns only after it is closed.
        frm.ShowDialog()
ExitSub:
        On Error Resume Next
        Exit Sub
' A runtime error is reported through ErrorProc, and control resumes at ExitSub, skipping the rest
' of the report.
ErrHand:
        ErrorProc("cmdReturnRptUserID_Click")
        Resume ExitSub
        Resume Next
    End Sub

    ''' <summary>
    ''' The overall returned amount is queried first and used as the 100% base for three breakdowns.
    ''' All three share the WHERE clause in vSQLCond, so their percentages are relative to one
    ''' total. The form is disabled while the report is built and re-enabled at ExitSub on every
    ''' exit path.
    ''' </summary>
    Private Sub cmdItemReturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdItemReturn.Click
        On Error GoTo ErrHand

        Dim frm As frmVSPBlank
        Dim vRs As FitsRS
        Dim vWidth As Object
        Dim vTitle As Object
        Dim vStr As String = ""
        Dim vCPrinter As Object
        Dim vDateB As Object
        Dim vDateE As Object
        Dim vGroupKey As Object
        Dim vItemAmt As Object
        Dim vTotAmt As Object
        Dim vSQLCond As Object
        Dim vAmtPerc As Object

        Me.Enabled = False

        frm = New frmVSPBlank

        frm.fvHeader = _T("退菜分項統計表 (8cm)", "")

        Dim vWeekDay As Object

        vDateB = txtDateB.Text
        vDateE = txtDateE.Text
        ' The range is checked only when both dates are filled in. Both are strings, so the order
        ' test is a text comparison. A reversed range shows a message and jumps to ExitSub without
        ' printing.
        If vDateB <> "" And vDateE <> "" Then
            If vDateB > vDateE Then
                vStr = _T("日期設定錯誤", "")
                DisplblMsg(lblMsg, vStr, 0)
                GoTo ExitSub
            End If
        End If

        vCPrinter = GetSetting("AP7", "KP", "CPrinter", "")
        If vCPrinter <> "" Then
            If frm.IsPrinterInstalled(vCPrinter) Then
                frm.vsp.Device = vCPrinter
            End If
        End If
        ' A name typed in txtPrinter overrides the saved setting. It is applied only if installed;
        ' otherwise the device chosen from the setting, if any, remains.
        If txtPrinter.Text <> "" Then
            vCPrinter = txtPrinter.Text
        End If
        If vCPrinter <> "" Then
            If frm.IsPrinterInstalled(vCPrinter) Then
                frm.vsp.Device = vCPrinter
            Else
                ' Error, why ?
            End If
        End If

        vStr = _T("開始列印", "")
        DisplblMsg(lblMsg, vStr, 0)

        Me.Enabled = False
        frm.ResetPage(5, "")

        ' Here any nonzero price with a negative quantity counts, which is wider than the first
        ' report's filter on positive price and negative amount.
        vSQLCond = " Where OrderDate >= " & goFC.QuotDate(vDateB)
        vSQLCond &= "   And OrderDate <= " & goFC.QuotDate(vDateE)
        vSQLCond &= "   And Price <> 0 "
        vSQLCond &= "   And Qty < 0 "

        vSQL = "Select Sum(Amt) as SumAmt From OrderI "
        vSQL &= vSQLCond
        vRs = goFC.Execute(vSQL, 0)
        ' The aggregate sum is NULL when no lines match; the & "" concatenation turns that into an
        ' empty string before ValFS.
        If vRs.EOF Then
            vTotAmt = 0
        Else
            vTotAmt = ValFS(vRs("SumAmt") & "")
        End If

        With frm.vsp
            .TableSep = "#;"
            .MarginLeft = 200
            .StartDoc()
            If .PageWidth > 5000 Then .Columns = 2
            .TextAlign = VSPrinter8Lib.TextAlignSettings.taRightBottom
            .FontSize = 12
            .FontBold = True
            vStr = _T("退菜統計表", "")
            .Paragraph = vStr
            frm.AddFGLine(vStr)
            .CurrentY += 150
            .TextAlign = VSPrinter8Lib.TextAlignSettings.taLeftBottom
            .Paragraph = _T("店名", "") & ": " & gStoreID
            frm.AddFGLine(_T("店名", "") & ": " & gStoreID)
            .CurrentY += 50
            .FontSize = 10
            .FontBold = False
            vStr = _T("日期", "") & ": " & vDateB & "-" & vDateE
            .Paragraph = vStr
            frm.AddFGLine(vStr)

            .CurrentY += 100
            ' Print by Date
            vSQL = "Select OrderDate , sum(Amt) as Amt From OrderI "
            vSQL &= vSQLCond
            vSQL &= " Group By OrderDate "
            vSQL &= " Order by OrderDate "
            vRs = goFC.Execute(vSQL, 0)
            If Not vRs.EOF Then
                vTitle = _T("日期#星期#金額#百分比", "")
                vWidth = "^1000#^700#>900#>800;"
                .AddTable(vWidth, "", vTitle, "", "", True)
                frm.AddFGLine(vTitle)
                While Not vRs.EOF
                    vGroupKey = vRs("OrderDate") & ""
                    ' The weekday is taken from the raw date value before it is reformatted as
                    ' yyyyMMdd for display.
                    vWeekDay = CWeekDay(vGroupKey)
                    vGroupKey = FormatFS(vGroupKey, "yyyyMMdd")
                    vItemAmt = ValFS(vRs("Amt") & "")
                    ' Groups summing to zero are skipped. They add nothing to the total, so the
                    ' shown amounts still add up to vTotAmt.
                    If vItemAmt = 0 Then GoTo ContinueLine
                    If vTotAmt = 0 Then
                        vAmtPerc = 0
                    Else
                        ' The percentage is rounded to two decimals. For -250 of a -1000 total:
                        ' -250*10000/-1000 = 2500, plus 0.5 gives 2500.5, Int gives 2500, and
                        ' dividing by 100 gives 25, printed as 25%. A zero total yields 0 instead
                        ' of dividing by zero.
                        vAmtPerc = Int(vItemAmt * 10000 / vTotAmt + 0.5) / 100
                    End If
                    vStr = vGroupKey & "#"
                    vStr &= vWeekDay & "#"
                    vStr &= vItemAmt & "#"
                    vStr &= vAmtPerc & "%;"
                    .AddTable(vWidth, vTitle, vStr, "", "", True)
                    frm.AddFGLine(vStr)
ContinueLine:
                    vRs.MoveNext()
                End While
                ' The closing row prints the overall total as 100% rather than summing the listed
                ' rows.
                vStr = _T("小計##", "") & vTotAmt & "#"
                vStr &= "100%" & ";"
                .AddTable(vWidth, vTitle, vStr, "", "", True)
                frm.AddFGLine(vStr)
            End If

            .CurrentY += 200
            ' Same breakdown keyed by OrderUserID, with the same skip and percentage rules.
            vSQL = "Select OrderUserID , sum(Amt) as Amt From OrderI "
            vSQL &= vSQLCond
            vSQL &= " Group By OrderUserID "
            vSQL &= " Order by OrderUserID "
            vRs = goFC.Execute(vSQL, 0)
            If Not vRs.EOF Then
                vTitle = _T("收款人員#金額#百分比", "")
                vWidth = "<1400#>900#>800;"
                .AddTable(vWidth, "", vTitle, "", "", True)
                frm.AddFGLine(vTitle)
                While Not vRs.EOF
                    vGroupKey = vRs("OrderUserID") & ""
                    vItemAmt = ValFS(vRs("Amt") & "")
                    If vItemAmt = 0 Then GoTo ContinueLine02
                    If vTotAmt = 0 Then
                        vAmtPerc = 0
                    Else
                        vAmtPerc = Int(vItemAmt * 10000 / vTotAmt + 0.5) / 100
                    End If
                    vStr = vGroupKey & "#"
                    vStr &= vItemAmt & "#"
                    vStr &= vAmtPerc & "%;"
                    .AddTable(vWidth, vTitle, vStr, "", "", True)
                    frm.AddFGLine(vStr)
ContinueLine02:
                    vRs.MoveNext()
                End While
                vStr = _T("小計#", "")
                vStr = vStr & vTotAmt & "#"
                vStr &= "100%" & ";"
                .AddTable(vWidth, vTitle, vStr, "", "", True)
                frm.AddFGLine(vStr)
            End If

            .CurrentY += 200
            ' Print by Remark
            vSQL = "Select Remark , sum(Amt) as Amt From OrderI"
            vSQL &= vSQLCond
            vSQL &= " Group By Remark "
            vSQL &= " Order by Remark "
            vRs = goFC.Execute(vSQL, 0)
            If Not vRs.EOF Then
                vTitle = _T("退菜原因#金額#百分比", "")
                vWidth = "<1400#>900#>800;"
                .AddTable(vWidth, "", vTitle, "", "", True)
                frm.AddFGLine(vTitle)
                While Not vRs.EOF
                    vGroupKey = vRs("Remark") & ""
                    vItemAmt = ValFS(vRs("Amt") & "")
                    If vItemAmt = 0 Then GoTo ContinueLine03
                    If vTotAmt = 0 Then
                        vAmtPerc = 0
                    Else
                        vAmtPerc = Int(vItemAmt * 10000 / vTotAmt + 0.5) / 100
                    End If
                    vStr = vGroupKey & "#"
                    vStr &= vItemAmt & "#"
                    vStr &= vAmtPerc & "%;"
                    .AddTable(vWidth, vTitle, vStr, "", "", True)
                    frm.AddFGLine(vStr)
ContinueLine03:
                    vRs.MoveNext()
                End While
                vStr = _T("小計#", "")
                vStr = vStr & vTotAmt & "#"
                vStr &= "100%" & ";"
                .AddTable(vWidth, vTitle, vStr, "", "", True)
                frm.AddFGLine(vStr)
            End If

            ' A blank paragraph separates the tables from a closing line that repeats the date
            ' range. That line goes only to the printer, not to AddFGLine.
            .Paragraph = ""

            vStr = _T("日期: ", "") & vDateB & "-" & vDateE
            .Paragraph = vStr

            .EndDoc()
        End With

        frm.ShowDialog()

        ' Reached only after the preview closes; the date-error path skips this message.
        vStr = _T("列印完成", "")
        DisplblMsg(lblMsg, vStr, 0)

ExitSub:
        On Error Resume Next
        Me.Enabled = True
        Exit Sub
' On error, ExitSub still re-enables the form.
ErrHand:
        ErrorProc("cmdItemReturn_Click")
        Resume ExitSub
        Resume Next
    End Sub
End Class
