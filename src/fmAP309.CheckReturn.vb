' Builds and previews a report of returned order items for the date range in txtDateB and
' txtDateE. It keeps only returns that came at least the minutes in txtCheckTime after the item
' was first ordered. An outer query lists each returned item, keyed by order date, check number,
' OrderPID and item name. For each key a second query finds the first order time and drops the key
' when the return came too soon. For kept keys a third query prints every OrderI row of that key
' in time order, with the check's BillTime from OCheck, to both the frmPrint VSPrinter table and
' frm.AddFGLine.
Partial Public Class fmAP309
    Inherits System.Windows.Forms.Form

    Private Sub cmdCheckReturn_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCheckReturn.Click
        ' Any error jumps to ErrHandler, which reports through bmBase.ErrorProc and then leaves
        ' through ExitHandler.
        On Error GoTo ErrHandler
        Dim vDateB, vDateE, vCheckTime As Object
        Dim LoopRS, LoopRS2, CheckRS As FitsRS
        Dim vMinutes, vMsg As String
        Dim vCheckNo, vBillTime, vOrderDate, vOrderTime, vRemark, vReturnTime As Object
        Dim vAmt As Object
        Dim vOrderPID As Object
        Dim vLine, vItemName, vUserName As Object
        Dim vQty As Object
        Dim vLastOrderDate, vLastCheckNo, vLastOrderPID As Object
        vDateB = txtDateB.Text
        vDateE = txtDateE.Text
        ' Threshold in minutes, converted from the text box through bmBase.ValFS so it can be
        ' compared with the minute difference below.
        vCheckTime = bmBase.ValFS(txtCheckTime.Text)
        Dim frm As New frmPrint
        frm.ResetPage(11)
        frm.fvHeader = bmBase._T("退菜檢查表", "")
        frm.fvProgID = App.EXEName & "R2"

        With frm.vsp
            ' With "#" between cells and ";" between rows, every vTitle and vLine below must hold
            ' exactly ten #-separated fields to match the ten columns of vFmt.
            .TableSep = "#;"
            .StartDoc()

            .CurrentY += 200
            .TextAlign = VSPrinter8Lib.TextAlignSettings.taJustMiddle
            .Paragraph = bmBase._T("統計期間", "") & " : " & vDateB & bmBase._T(" 至 ", "") & vDateE
            vLine = bmBase._T("#統計期間:#", "") & vDateB & bmBase._T("#至#", "") & vDateE
            frm.AddFGLine(vLine)

            .Paragraph = bmBase._T("檢查間隔時間:", "") & " " & txtCheckTime.Text
            .CurrentY += 500
            .FontBold = False
            .FontSize = 10
            Dim vFmt, vTitle As String
            ' Each field gives one column's alignment (^ centre, < left, > right) and width, so
            ' quantity and amount are right-aligned.
            vFmt = "^1200#<1400#^650#<1100#<2000#^650#>550#>650#<1200#<900;"
            vTitle = bmBase._T(" 日期#帳單號#收款#桌次#項目名稱#時間#數量#金額#原因#點單人", "")
            .AddTable(vFmt, "", vTitle, "", Color.Yellow, True)
            frm.AddFGLine(vTitle)

            '抓取退菜資料
            '單號，日期，時間，桌號(OrderPID)，點單人員，菜名，數量，金額，備註，收銀員(登帳人員)
            vSQL = "Select OrderDate , RefCheckNo , OrderPID , ItemName , Max(FileDate) as ReturnTime From OrderI "
            ' Rows with a negative Qty are returns. Grouping by date, check, OrderPID and item
            ' collapses several return rows into one key, and Max(FileDate) keeps the latest one
            ' as ReturnTime.
            vSQL = vSQL & " Where orderDate >= " & goFC.QuotDate(vDateB)
            vSQL = vSQL & "   And OrderDate <= " & goFC.QuotDate(vDateE)
            vSQL = vSQL & "   And Qty < 0 "
            vSQL = vSQL & " Group by OrderDate , RefCheckNo , OrderPID , ItemName "
            vSQL = vSQL & " Order by OrderDate , RefCheckNo , OrderPID , ItemName "
            LoopRS = goFC.Execute(vSQL, 0)
            ' With no returns the message is shown and the sub returns before EndDoc, so no
            ' preview opens.
            If LoopRS.EOF Then
                vMsg = bmBase._T("沒有退菜記錄", "")
                bmBase.DisplblMsg(lblMsg, vMsg, 0)
                Exit Sub
            End If
            While Not LoopRS.EOF
                vCheckNo = LoopRS("RefCheckNo") & ""
                vOrderDate = LoopRS("OrderDate") & ""
                vReturnTime = LoopRS("ReturnTime") & ""
                vItemName = LoopRS("ItemName") & ""
                vOrderPID = LoopRS("OrderPID") & ""
                '取點單時間
                vSQL = "Select min(FileDate) as OrderTime From OrderI "
                vSQL = vSQL & " Where OrderDate = " & goFC.QuotDate(vOrderDate)
                vSQL = vSQL & "   And RefCheckNo = " & bmBase.QuotStr(vCheckNo, False)
                vSQL = vSQL & "   And OrderPID = " & bmBase.QuotStr(vOrderPID, False)
                vSQL = vSQL & "   And ItemName = " & bmBase.QuotStr(vItemName, False)
                vSQL = vSQL & "   And Qty > 0 "
                CheckRS = goFC.Execute(vSQL, 0)
                If Not CheckRS.EOF Then
                    vOrderTime = CheckRS("ordertime") & ""
                    ' Example: ordered at 12:00, returned at 12:05, threshold 10 gives 5 < 10, so
                    ' the key is skipped; returned at 12:15 gives 15 and it is kept. Keys with no
                    ' positive row or an empty time are not filtered out.
                    If vOrderTime <> "" And vReturnTime <> "" Then
                        vMinutes = DateDiff("n", vOrderTime, vReturnTime)
                        If vMinutes < vCheckTime Then
                            ' The skip branch advances the outer recordset itself, since Continue
                            ' While would otherwise revisit the same key endlessly.
                            LoopRS.MoveNext()
                            Continue While
                        End If
                    End If
                End If
                ' Lists both the order and the return rows of the key in time order, so the report
                ' shows what was ordered and what came back.
                vSQL = "Select Qty , Amt , FileDate , remark , OrderUserID  From OrderI "
                vSQL = vSQL & " Where OrderDate = " & goFC.QuotDate(vOrderDate)
                vSQL = vSQL & "   And RefCheckNo = " & bmBase.QuotStr(vCheckNo, False)
                vSQL = vSQL & "   And OrderPID = " & bmBase.QuotStr(vOrderPID, False)
                vSQL = vSQL & "   And ItemName = " & bmBase.QuotStr(vItemName, False)
                vSQL = vSQL & " Order By FileDate "
                CheckRS = goFC.Execute(vSQL, 0)
                While Not CheckRS.EOF
                    vQty = bmBase.ValFS(CheckRS("Qty") & "")
                    vAmt = bmBase.ValFS(CheckRS("Amt") & "")
                    vOrderTime = CheckRS("FileDate") & ""
                    vRemark = CheckRS("Remark") & ""
                    vUserName = CheckRS("OrderUserID") & ""
                    ' BillTime is read once per printed row. An empty check number or no matching
                    ' OCheck row leaves the column blank.
                    If vCheckNo <> "" Then
                        vSQL = "Select BillTime From OCheck "
                        vSQL = vSQL & " Where CheckNo = " & bmBase.QuotStr(vCheckNo, False)
                        LoopRS2 = goFC.Execute(vSQL, 0)
                        If LoopRS2.EOF Then
                            vBillTime = ""
                        Else
                            vBillTime = LoopRS2("BillTime") & ""
                        End If
                    Else
                        vBillTime = ""
                    End If
                    ' Date, check number with its bill time, and OrderPID are left blank when they
                    ' equal the previous printed row. Each group therefore shows them only on its
                    ' first line, and the comparison carries over from one key to the next.
                    If vLastOrderDate = "" Or vLastOrderDate <> vOrderDate Then
                        vLine = vOrderDate & "#"
                    Else
                        vLine = "#"
                    End If
                    If vLastCheckNo = "" Or vLastCheckNo <> vCheckNo Then
                        vLine = vLine _
                                   & vCheckNo & "#" & vBillTime & "#"
                    Else
                        vLine = vLine & "##"
                    End If
                    If vLastOrderPID = "" Or vLastOrderPID <> vOrderPID Then
                        vLine = vLine & vOrderPID & "#"
                    Else
                        vLine = vLine & "#"
                    End If
                    vLine = vLine & vItemName & "#"
                    ' Here vOrderTime holds this row's own FileDate, shown as hours and minutes.
                    vLine = vLine & bmBase.FormatFS(vOrderTime, "HH:mm") & "#"
                    vLine = vLine & vQty & "#"
                    vLine = vLine & vAmt & "#"
                    vLine = vLine & vRemark & "#"
                    vLine = vLine & vUserName

                    .AddTable(vFmt, vTitle, vLine, Color.Yellow, "", True)
                    frm.AddFGLine(vLine)
                    ' Updated only after the row is written, so the next row is compared against
                    ' this one.
                    vLastOrderPID = vOrderPID
                    vLastOrderDate = vOrderDate
                    vLastCheckNo = vCheckNo
                    CheckRS.MoveNext()
                End While
                LoopRS.MoveNext()
            End While
            .EndDoc()
        End With
        ' Opens the preview modally once every row is in the finished document.
        frm.ShowDialog()
ExitHandler:
        On Error Resume Next
        Exit Sub
ErrHandler:
        Call bmBase.ErrorProc("cmdCheckReturn_Click")
        GoTo ExitHandler
        Resume Next
    End Sub

End Class
