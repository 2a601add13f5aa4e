' Two button handlers print reports of returned items, meaning order lines with a negative
' quantity, for the date range typed into txtDateB and txtDateE. Each creates a frmVSPBlank
' preview form and picks its printer from a saved setting, which txtPrinter can override. It then
' writes heading paragraphs and table rows to the form's vsp document, mirrors each line through
' AddFGLine, and shows the form modally. The first handler totals returns per item name; the
' second lists each return row, grouped day by day. Both send errors through ErrorProc to a shared
' exit block that restores the form's state.
Option Strict Off
Option Explicit On

Imports C1.Win.C1FlexGrid
Imports FITS.JsonAccessor

Partial Public Class fmAP309
    Inherits System.Windows.Forms.Form

    Private Sub cmdItemReturn_2Col_Click(sender As Object, e As EventArgs) Handles cmdItemReturn_2Col.Click
        On Error GoTo ErrorHandler

        Dim oRes As FitsRS
        Dim frm As frmVSPBlank
        Dim vY As String = ""
        Dim vDateB, vDateE, vItemName, vCPrinter As Object
        Dim vDate As Object
        Dim vQty, vAmt As Object
        Dim vHeader, vAlign, vWidth As String

        vDateB = txtDateB.Text
        vDateE = txtDateE.Text

        '將日期改回西元
        vDate = bmBase.CVDate(vDateB)

        Cursor = Cursors.WaitCursor
        bmBase.DoEvents()

        frm = New frmVSPBlank
        ' The saved printer name is read from the AP7/KP/CPrinter setting and becomes the device
        ' only if that printer is installed.
        vCPrinter = GetSetting("AP7", "KP", "CPrinter", "")
        If vCPrinter <> "" Then
            If frm.IsPrinterInstalled(vCPrinter) Then
                frm.vsp.Device = vCPrinter
            End If
        End If

        ' A name typed in txtPrinter replaces the saved one, even when that printer is not
        ' installed, so the layout choice below can still depend on it.
        If txtPrinter.Text <> "" Then vCPrinter = txtPrinter.Text

        If vCPrinter <> "" Then
            If frm.IsPrinterInstalled(vCPrinter) Then
                frm.vsp.Device = vCPrinter
            End If
        End If

        frm.fvHeader = bmBase._T("2欄式退菜統計表", "")
        frm.fvProgID = App.EXEName & "_2Col"

        frm.ResetPage(10, "")

        With frm.vsp
            .StartDoc()
            .TableSep = "#;"
            ' Only a printer named exactly "CPrinter" gets the narrow single-column layout. Any
            ' other value, including an empty one, gets the two-column layout with wider margins.
            If vCPrinter <> "CPrinter" Then
                .MarginLeft = 500
                .MarginRight = 500
                .Columns = 2

                .FontSize = 11
                .FontBold = True
                .TextAlign = VSPrinter8Lib.TextAlignSettings.taLeftTop
                .Paragraph = _T("店名", "") & ": " & gStoreID

                vY = _T("店名", "") & ": " & gStoreID
                frm.AddFGLine(vY)

                .Paragraph = _T("期間", "") & ": " & vDateB & "-" & vDateE

                vY = _T("期間", "") & ": " & vDateB & "-" & vDateE
                frm.AddFGLine(vY)

                .FontSize = 10
                .FontBold = False

                ' TableSep "#;" makes '#' separate columns and ';' end a row, so this spec defines
                ' three columns: item, quantity and amount.
                vWidth = ">2230#600#>1050;"
                vAlign = ""
                vHeader = _T("品  項#數量#金額;", "")
                frm.AddFGLine(vHeader)
            Else
                .MarginLeft = 350
                .MarginRight = 350

                .FontSize = 10
                .FontBold = True
                .Paragraph = _T("店名", "") & ":" & gStoreID
                .Paragraph = _T("期間", "") & ":" & vDateB & "~" & vDateE
                .FontSize = 9
                .FontBold = False
                .Columns = 1

                vWidth = "<2200#>600#>1050;"
                vAlign = ""
                vHeader = _T("品  項#數量#金額;", "")
                frm.AddFGLine(vHeader)
                .TextAlign = VSPrinter8Lib.TextAlignSettings.taRightBottom
            End If

            ' The header row is added as a table of its own, before any data rows.
            .AddTable(vWidth, vAlign, vHeader, "", "", False)

            '顯示資料
            vSQL = "Select ItemName, sum(Qty) as SumQty, Sum(Amt) as SumAmt "
            vSQL = vSQL & "  FROM ORDERI "
            ' Both date bounds are inclusive, and QuotDate formats each bound for the SQL text.
            vSQL = vSQL & " where OrderDate >= " & goFC.QuotDate(vDateB)
            vSQL = vSQL & "   AND OrderDate <= " & goFC.QuotDate(vDateE)
            ' Only negative quantities count as returns, so the sums come out negative. For
            ' example, two returns of -1 give SumQty -2.
            vSQL = vSQL & "   AND Qty < 0 "
            vSQL = vSQL & "   Group by ItemName "
            vSQL = vSQL & "   order by Itemname "

            oRes = goFC.Execute(vSQL, 0)
            Do While oRes.EOF = False
                ' Appending "" turns a null field into an empty string before ValFS converts it.
                vQty = bmBase.ValFS(oRes.FIELDS("SumQty") & "")
                vAmt = bmBase.ValFS(oRes.FIELDS("SumAmt") & "")
                vItemName = oRes.FIELDS("ItemName") & ""

                ' Each row is built as "name#qty#amt;", for example "Tea#-2#-60;".
                vY = vItemName & "#"
                vY = vY & vQty & "#"
                vY = vY & vAmt & ";"

                .AddTable(vWidth, vHeader, vY, "", "", True)
                frm.AddFGLine(vY)

                oRes.MoveNext()
            Loop
            ' The document is set back to one column before EndDoc.
            .Columns = 1
            .EndDoc()
        End With
        Cursor = Cursors.Default
        ' ShowDialog blocks until the preview is closed. The exit block runs only after that.
        frm.ShowDialog()

        ' An error ends the report at EndSub, which always restores the cursor.
        GoTo EndSub
ErrorHandler:
        bmBase.ErrorProc("cmdItemReturn_2Col_Click")
        Resume EndSub
EndSub:
        ' On Error Resume Next stops a failure during cleanup from jumping back into ErrorHandler.
        On Error Resume Next
        Cursor = Cursors.Default
    End Sub

    Private Sub cmdItemReturn3_Click(sender As Object, e As EventArgs) Handles cmdItemReturn3.Click
        On Error GoTo ErrorHandler

        Dim oRes As FitsRS
        Dim frm As frmVSPBlank
        Dim vMsg As String = ""
        Dim vDateB, vDateE, vCPrinter As Object
        Dim vOrderTime, vItemName, vOrderUserID, vRemark As Object
        Dim vQty As Object
        Dim vOrderDate As Object
        Dim vText As Object
        Dim vHeader, vWidth As String

        ' The form stays disabled while the report is built. The exit block re-enables it on every
        ' path.
        Enabled = False
        Cursor = Cursors.WaitCursor
        frm = New frmVSPBlank

        vDateB = txtDateB.Text
        vDateE = txtDateE.Text

        ' The dates are compared as text, so the check is only reliable when both use the same
        ' fixed-width format.
        If vDateB <> "" And vDateE <> "" Then
            If vDateB > vDateE Then
                vMsg = _T("日期設定錯誤", "")
                DisplblMsg(lblMsg, vMsg, 0)
                ' Leaving here skips printing. The preview form already created is never shown.
                GoTo EndSub
            End If
        End If

        vCPrinter = GetSetting("AP7", "KP", "CPrinter", "")
        If vCPrinter <> "" Then
            If frm.IsPrinterInstalled(vCPrinter) Then
                frm.vsp.Device = vCPrinter
            End If
        End If

        If txtPrinter.Text <> "" Then vCPrinter = txtPrinter.Text

        If vCPrinter <> "" Then
            If frm.IsPrinterInstalled(vCPrinter) Then
                frm.vsp.Device = vCPrinter
            End If
        End If

        vMsg = _T("開始列印", "")
        DisplblMsg(lblMsg, vMsg, 0)
        Enabled = False

        '主檔..
        frm.fvHeader = _T("退單明細表(8CM)", "")

        frm.ResetPage(5, "")
        With frm.vsp
            .TableSep = "#;"
            .MarginLeft = 100
            .StartDoc()

            ' Pages wider than 5000 units get two columns, so a narrow receipt page keeps one.
            If .PageWidth > 5000 Then .Columns = 2

            .TextAlign = VSPrinter8Lib.TextAlignSettings.taRightBottom
            .FontSize = 12
            .FontBold = True

            vText = _T("退單明細表(TM88)", "")
            .Paragraph = vText
            frm.AddFGLine(vText)

            ' CurrentY is moved down to add vertical gaps between heading blocks.
            .CurrentY = .CurrentY + 150

            .TextAlign = VSPrinter8Lib.TextAlignSettings.taLeftBottom
            .Paragraph = _T("店名", "") & ": " & gStoreID

            frm.AddFGLine(_T("店名", "") & ": " & gStoreID)

            .CurrentY = .CurrentY + 50

            .FontSize = 9
            .FontBold = False


            vText = _T("統計期間", "") & ": " & vDateB & "-" & vDateE
            .Paragraph = vText
            frm.AddFGLine(vText)
            .CurrentY = .CurrentY + 100

            ' The range is converted to dates so the loop can step one day at a time, with both
            ' ends inclusive.
            vDateB = bmBase.CVDate(vDateB)
            vDateE = bmBase.CVDate(vDateE)
            vOrderDate = vDateB
            Do While vOrderDate <= vDateE

                vSQL = " Select OrderDate , OrderTime , ItemName , Qty , OrderUserID , Remark"
                vSQL = vSQL & " From OrderI"
                vSQL = vSQL & " Where OrderDate >= " & goFC.QuotDate(vOrderDate)
                vSQL = vSQL & " And OrderDate <= " & goFC.QuotDate(vOrderDate)
                ' Lines with a price of zero or less are left out here, although the per-item
                ' report counts them.
                vSQL = vSQL & " And Price > 0"
                vSQL = vSQL & " And Qty < 0"
                vSQL = vSQL & " Order By OrderTime"


                oRes = goFC.Execute(vSQL, 0)
                ' Days with no returns print nothing, not even their date heading.
                If oRes.EOF = False Then
                    .Paragraph = ""
                    vText = _T("※日期:", "") & Format(vOrderDate, gCalendar)
                    .Paragraph = vText
                    frm.AddFGLine(vText)

                    ' The column header is printed again for each day that has returns.
                    vHeader = _T("時間#項目#數#人員/原因", "")
                    vWidth = "<650#<1500#>450#<1200;"
                    .AddTable(vWidth, "", vHeader, "", "", True)
                    frm.AddFGLine(vHeader)

                    Do While oRes.EOF = False
                        vOrderTime = bmBase.FormatFS(oRes.FIELDS("ordertime") & "", "hh:mm")
                        vItemName = oRes.FIELDS("ItemName") & ""
                        vQty = bmBase.ValFS(oRes.FIELDS("Qty") & "")
                        vOrderUserID = oRes.FIELDS("OrderUserID") & ""
                        vRemark = oRes.FIELDS("Remark") & ""


                        vText = vOrderTime & "#"
                        vText = vText & vItemName & "#"
                        vText = vText & vQty & "#"
                        ' The user ID and the remark share the fourth column, joined by "/".
                        vText = vText & vOrderUserID & "/"
                        vText = vText & vRemark & ";"

                        .AddTable(vWidth, vHeader, vText, "", "", True)
                        frm.AddFGLine(vText)
                        oRes.MoveNext()
                    Loop
                End If
                ' Adding one day moves the loop forward. It stops once the date passes vDateE.
                vOrderDate = DateAdd(DateInterval.Day, 1, vOrderDate)
            Loop

            .EndDoc()
        End With

        frm.ShowDialog()

        ' The completion message appears only on the success path. An error goes straight to
        ' ErrorProc instead.
        vMsg = _T("列印完成", "")
        DisplblMsg(lblMsg, vMsg, 0)

        GoTo EndSub
ErrorHandler:
        bmBase.ErrorProc("cmdItemReturn3_Click")
        Resume EndSub
EndSub:
        On Error Resume Next
        Enabled = True
        Cursor = Cursors.Default
    End Sub

End Class
