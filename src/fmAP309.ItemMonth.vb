' Builds and prints a per-item daily quantity report for a date range of at most 31 days. Item
' names are copied from fgMenuItem into the grid fg4. Each item's order lines are summed per
' OPDate into day columns, with a total quantity and a total amount per item. A final totals row
' is added, then fg4 is rendered row by row as a VSPrinter table in a frmPrint preview. The form
' stays disabled during the work and is re-enabled at ExitSub on every path.
Imports ADODB
Imports VSPrinter8Lib

Partial Public Class fmAP309
    Inherits System.Windows.Forms.Form

    Private Sub cmdPrintItemMonth_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrintItemMonth.Click
        On Error GoTo ErrHandle
        Dim vbMsg As String = ""
        Dim frm As frmPrint
        Dim adoT As FitsRS
        Dim i As Integer
        Dim iCol As Integer
        Dim vMName As String
        Dim BDate, EDate, rDate, iCntDays, vColFmt, vPrtTitle, Value
        Dim vMoney, iTAmt, iTQty, vQty

        If Trim(txtDateB.Text) = "" Then
            vbMsg = _T("請輸入統計日期", "")
            bmBase.DisplblMsg(lblMsg, vbMsg, 0)
            GoTo ExitSub
        End If
        If Trim(txtDateE.Text) = "" Then
            vbMsg = _T("請輸入統計日期", "")
            bmBase.DisplblMsg(lblMsg, vbMsg, 0)
            GoTo ExitSub
        End If
        BDate = bmBase.CVDate(txtDateB.Text)
        EDate = bmBase.CVDate(txtDateE.Text)
        If BDate > EDate Then
            vbMsg = _T("統計日期輸入錯誤", "")
            bmBase.DisplblMsg(lblMsg, vbMsg, 0)
            GoTo ExitSub
        End If
        ' The range is inclusive. For example, from the 1st to the 10th gives 10 days, so fg4 gets
        ' 13 columns: the name, days 1 to 10, total quantity in column 11 and total amount in
        ' column 12.
        iCntDays = DateDiff("d", BDate, EDate) + 1
        ' Ranges longer than 31 days leave here without a message.
        If iCntDays > 31 Then GoTo ExitSub
        With fg4
            .Cols = iCntDays + 3
            .Rows = 1
            For i = 1 To fgMenuItem.Rows - 1
                vMName = Trim(fgMenuItem.Item(i, 1))
                ' Blank names in column 1 of fgMenuItem are skipped, so empty selector rows add no
                ' report rows.
                If vMName = "" Then Continue For
                fg4.AddItem(vMName)
            Next i
            If .Rows = 1 Then
                vbMsg = _T("請先選擇要統計的單品", "")
                bmBase.DisplblMsg(lblMsg, vbMsg, 0)
                GoTo ExitSub
            End If
        End With
        ' The totals row is always the last row, which is why the item loops stop at Rows - 2.
        fg4.AddItem(_T("合計", ""))
        vbMsg = _T("開始列印....", "")
        bmBase.DisplblMsg(lblMsg, vbMsg, 0)
        ' The form stays disabled until ExitSub, which runs on success, validation exits and
        ' errors alike.
        Me.Enabled = False
        '尋找各單品金額
        For i = 1 To fg4.Rows - 2
            vMName = fg4.Item(i, 0)
            iTQty = 0 : iTAmt = 0
            vSQL = "Select OPDate , Sum(Qty) as SumQty , sum(Amt) as SumAmt From orderi "
            vSQL = vSQL & " Where OPDate >= " & FitsDB.goFC.QuotDate(BDate)
            vSQL = vSQL & "   And OPDate <= " & FitsDB.goFC.QuotDate(EDate)
            vSQL = vSQL & "   And ItemName = " & bmBase.QuotStr(vMName, False)
            vSQL = vSQL & " Group by OPDate "
            adoT = FitsDB.goFC.Execute(vSQL, 0)
            If adoT.EOF Then
                iTAmt = 0 : iTQty = 0
            Else
                Do While adoT.EOF = False
                    rDate = bmBase.CVDate(adoT("OPDate") & "")
                    vMoney = bmBase.ValFS(adoT("SumAmt") & "")
                    vQty = bmBase.ValFS(adoT("SumQty") & "")
                    ' This maps a date to its day column. With BDate on the 1st, an OPDate on the
                    ' 3rd gives 2 + 1, which is column 3.
                    iCol = DateDiff("d", BDate, rDate) + 1
                    fg4.Item(i, iCol) = bmBase.ValFS(vQty)
                    iTAmt = iTAmt + vMoney
                    iTQty = iTQty + vQty
                    adoT.MoveNext()
                Loop
            End If
            ' Amounts are only accumulated into this column and are not shown per day.
            fg4.Item(i, fg4.Cols - 1) = iTAmt
            fg4.Item(i, fg4.Cols - 2) = iTQty
            '顯示月統計資料
        Next i
        '顯示總金額
        For iCol = 1 To fg4.Cols - 1
            iTQty = 0
            For i = 1 To fg4.Rows - 2
                iTQty = iTQty + bmBase.ValFS(fg4.Item(i, iCol))
            Next i
            fg4.Item(fg4.Rows - 1, iCol) = iTQty
        Next iCol
        frm = New frmPrint
        frm.ResetPage(fg4.Cols)
        frm.vsp.TableSep = "#;"
        frm.fvHeader = _T("單品月統計表", "")
        frm.AddFGLine(frm.fvHeader)
        frm.fvProgID = App.EXEName
        With frm.vsp
            ' More than 15 day columns switch to landscape so the table fits.
            If iCntDays > 15 Then .Orientation = OrientationSettings.orLandscape Else .Orientation = OrientationSettings.orPortrait
            .StartDoc()
            .FontName = "Tahoma"
            .TextAlign = TextAlignSettings.taLeftBottom
            .FontSize = 12
            Value = _T("統計期間", "") & ": " & bmBase.FormatFS(BDate, bmBase.gCalendar) & _T(" 至 ", "") & bmBase.FormatFS(EDate, bmBase.gCalendar)
            .Paragraph = Value
            frm.AddFGLine(Value)
            .CurrentY = .CurrentY + 200
            ' In the VSPrinter format, < means left, ^ centre and > right, followed by a width.
            ' "#" separates columns and ";" ends a row, matching TableSep.
            vPrtTitle = _T("品名", "") : vColFmt = "<1350"
            rDate = BDate
            Do While rDate <= EDate
                ' Day headers show only the day of the month, so ranges crossing a month boundary
                ' repeat numbers like 30, 31, 1.
                vPrtTitle = vPrtTitle & "#" & DateAndTime.Day(rDate)
                vColFmt = vColFmt & "#^420"
                rDate = DateAdd(DateInterval.Day, 1, rDate)
            Loop
            vPrtTitle = vPrtTitle & _T("#總數#總金額", "")
            vColFmt = vColFmt & "#>500#>700;"
            .FontSize = 8
            .TextAlign = TextAlignSettings.taRightBottom
            .AddTable(vColFmt, "", vPrtTitle, "", Color.Yellow, True)
            frm.AddFGLine(vPrtTitle)
            '列印表頭
            For i = 1 To fg4.Rows - 1
                Value = ""
                For iCol = 0 To fg4.Cols - 1
                    If iCol = 0 Then
                        Value = fg4.Item(i, iCol)
                    Else
                        Value = Value & "#" & fg4.Item(i, iCol)
                    End If
                Next iCol
                Value = Value & ";"
                .AddTable(vColFmt, vPrtTitle, Value, Color.Yellow, "", True)
                frm.AddFGLine(Value)
            Next i
            .EndDoc()
        End With
        '列印統計表
        frm.ShowDialog()
        lblMsg.Text = ""
ExitSub:
        ' Errors are suppressed here so re-enabling the form cannot fail back into ErrHandle.
        On Error Resume Next
        Me.Enabled = True
        Exit Sub
ErrHandle:
        Call bmBase.ErrorProc("cmdPrintItemMonth_Click")
        Resume ExitSub
        Resume Next
    End Sub
End Class
