' Two button handlers on this form print narrow receipt-style reports of order lines from OrderI
' that have a positive Price and a zero Amt, within the dates typed into txtDateB and txtDateE.
' Each handler creates a frmVSPBlank preview and chooses its printer from the stored
' AP7/KP/CPrinter setting. It then queries through goFC.Execute and writes titles and tables into
' the vsp control, passing every printed line to AddFGLine as well. One report groups by Remark
' and breaks each group down by date, item and PriceCap; the other totals by RefKPType. Both show
' the preview modally, and on success or error they fall through to Validate, which disposes the
' form.
Partial Public Class fmAP309
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs one query for the per-Remark totals, then one detail query for each Remark, so a range
    ''' with N distinct Remarks issues N+1 queries.
    ''' </summary>
    Private Sub cmdFreeTypeList_Click(sender As System.Object, e As System.EventArgs) Handles cmdFreeTypeList.Click
        On Error GoTo Err
        Dim hdaPrinter As Object
        Dim rs1 As FitsRS, rs2 As FitsRS
        Dim hPriceCap, vDateE, hColFmt, hColTitle As Object
        Dim htotqty, htotprc, hSumQty, hSumPrc As Object
        Dim hNODO, hTitle, hRemark, hSDate, hDay As Object
        Dim hItemName As Object

        Dim frmV As New frmVSPBlank
        frmV.fvHeader = bmBase._T("招待分項統計表(8cm)", "")

        ' The stored printer is tried first and txtPrinter can then override it; a name that is
        ' not installed leaves the previously chosen device in place.
        hdaPrinter = GetSetting("AP7", "KP", "CPrinter", "")
        If hdaPrinter <> "" Then
            If frmV.IsPrinterInstalled(hdaPrinter) Then
                frmV.vsp.Device = hdaPrinter
            End If
        End If

        If txtPrinter.Text = "" Then
        Else
            hdaPrinter = txtPrinter.Text
            If frmV.IsPrinterInstalled(hdaPrinter) Then
                frmV.vsp.Device = hdaPrinter
            End If
        End If

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        frmV.ResetPage(10, "")
        frmV.vsp.Preview = True

        hNODO = 0
        ' Both dates are converted once and reused in the outer and inner queries, so the detail
        ' rows cover the same range as the group totals.
        hSDate = bmBase.CVDate(Me.txtDateB.Text)
        vDateE = bmBase.CVDate(Me.txtDateE.Text)

        vSQL = "select " & " Remark , " & _
        "sum(Qty) as SumQty , " & _
        "sum(qty * price) as SumAmt" & _
        " from orderi "

        vSQL = vSQL & " where OrderDate >= " & goFC.QuotDate(hSDate)
        vSQL = vSQL & " AND OrderDate <= " & goFC.QuotDate(vDateE)
        '折扣不能有負屬性
        vSQL = vSQL & " And ( Price > 0 And Amt = 0 ) "
        vSQL = vSQL & " And Qty <> 0 "

        vSQL = vSQL & " Group by Remark"

        ' rs1 holds one row per Remark with its summed quantity and amount; these sums become the
        ' group footer totals.
        rs1 = goFC.Execute(vSQL, 0)

        With frmV.vsp
            .MarginLeft = 300
            .MarginRight = 300
            .LineSpacing = 110
            .PhysicalPage = False
            .StartDoc()
            ' "#" separates cells and ";" ends a row, the convention followed by hColFmt,
            ' hColTitle and every row string built below.
            .TableSep = "#;"

            ' Pages wider than 5000 units are split into two columns; the setting is returned to
            ' one column before EndDoc.
            If .PageWidth > 5000 Then .Columns = 2
            .FontSize = 12
            .FontBold = True
            .TextAlign = VSPrinter8Lib.TextAlignSettings.taCenterMiddle
            hTitle = bmBase._T("招待分項統計表", "")
            .Paragraph = hTitle
            .CurrentY += 150
            frmV.AddFGLine(hTitle)
            .FontSize = 9
            .FontBold = False
            hTitle = bmBase._T("統計期間", "") & ": " & Format(hSDate, gCalendar) & " - " & Format(vDateE, gCalendar)
            .Paragraph = hTitle
            .CurrentY += 100
            frmV.AddFGLine(hTitle)
            .TextAlign = VSPrinter8Lib.TextAlignSettings.taCenterMiddle
            .TableBorder = VSPrinter8Lib.TableBorderSettings.tbAll
            .LineSpacing = 125
            .FontSize = 9

            ' Three columns of widths 1000, 1800 and 1000; "<" aligns left and ">" aligns right.
            hColFmt = "<1000#<1800#>1000;"
            hColTitle = bmBase._T("日期#項目名稱#數量/金額;", "")

            htotqty = 0

            While Not rs1.EOF
                hRemark = rs1("Remark") & ""
                htotqty = bmBase.ValFS(rs1("SumQty") & "")
                htotprc = bmBase.ValFS(rs1("SumAmt") & "")

                vSQL = "Select OrderDate , ItemName , PriceCap , sum(Qty) as TQty , sum(Qty * Price) as TAmt from OrderI "
                vSQL = vSQL & " where OrderDate >= " & goFC.QuotDate(hSDate)
                vSQL = vSQL & " AND OrderDate <= " & goFC.QuotDate(vDateE)
                vSQL = vSQL & " And Price > 0 And Amt = 0  "
                ' Restricts the detail query to the Remark currently in rs1, quoted through
                ' QuotStr.
                vSQL = vSQL & " And Remark = " & bmBase.QuotStr(hRemark, False)
                vSQL = vSQL & " Group by OrderDate , ItemName , PriceCap"
                vSQL = vSQL & " Order by OrderDate , ItemName , PriceCap"
                rs2 = goFC.Execute(vSQL, 0)

                ' With no detail rows, only the Remark's total line and a blank spacer paragraph
                ' are printed, and no table header.
                If rs2.EOF Then
                    .TextAlign = VSPrinter8Lib.TextAlignSettings.taLeftMiddle
                    .CurrentY += 200
                    hTitle = hRemark & bmBase._T("  總數量", "") & ":" & htotqty & bmBase._T("  總金額", "") & ":" & bmBase.FormatFS(htotprc, gAmtFmt)
                    .Paragraph = hTitle
                    frmV.AddFGLine(hTitle)
                    hTitle = ""
                    .Paragraph = hTitle
                    frmV.AddFGLine(hTitle)
                    .TextAlign = VSPrinter8Lib.TextAlignSettings.taCenterMiddle
                Else
                    .TextAlign = VSPrinter8Lib.TextAlignSettings.taLeftMiddle
                    hTitle = bmBase._T("類別", "") & ":" & hRemark
                    .Paragraph = hTitle
                    frmV.AddFGLine(hTitle)
                    .TextAlign = VSPrinter8Lib.TextAlignSettings.taCenterMiddle

                    .CurrentY += 50
                    ' The header row is added once for each Remark that has detail rows, before
                    ' its items.
                    .AddTable(hColFmt, "", hColTitle)
                    frmV.AddFGLine(hColTitle)

                    While Not rs2.EOF
                        hItemName = rs2("ItemName") & ""
                        hSumPrc = bmBase.ValFS(rs2("TAmt") & "")
                        hSumQty = bmBase.ValFS(rs2("TQty") & "")

                        hDay = rs2("OrderDate") & ""
                        ' The raw date is reformatted as month-day followed by the CWeekDay result
                        ' in parentheses, for example "03-05(" & CWeekDay(...) & ")".
                        hDay = bmBase.FormatFS(hDay, "MM-dd") & "(" & bmBase.CWeekDay(hDay) & ")"
                        hPriceCap = rs2("PriceCap") & ""
                        hTitle = ""
                        hTitle = hTitle & hDay & "#"
                        ' A non-empty PriceCap is appended after a hyphen, so item "Tea" with
                        ' PriceCap "L" prints as "Tea-L".
                        If hPriceCap <> "" Then
                            hTitle = hTitle & hItemName & "-" & hPriceCap & "#"
                        Else
                            hTitle = hTitle & hItemName & "#"
                        End If
                        ' Quantity and amount share a cell, e.g. TQty 3 and TAmt 150 give
                        ' "3/150;". The amount is not passed through gAmtFmt here, unlike in the
                        ' footer.
                        hTitle = hTitle & hSumQty & "/" & hSumPrc & ";"

                        .AddTable(hColFmt, hColTitle, hTitle, "", "", True)
                        frmV.AddFGLine(hTitle)
                        rs2.MoveNext()
                    End While
                    .TextAlign = VSPrinter8Lib.TextAlignSettings.taLeftMiddle
                    .CurrentY += 200
                    ' The footer uses the outer query's sums for this Remark, not a running total
                    ' of the printed detail rows.
                    hTitle = bmBase._T("[" & hRemark & "] 總數量:", "") & htotqty & bmBase._T("  總金額", "") & ":" & bmBase.FormatFS(htotprc, gAmtFmt)
                    .Paragraph = hTitle
                    frmV.AddFGLine(hTitle)
                    hTitle = ""
                    .Paragraph = hTitle
                    frmV.AddFGLine(hTitle)
                    .TextAlign = VSPrinter8Lib.TextAlignSettings.taCenterMiddle
                End If
                rs1.MoveNext()
            End While

            .Columns = 1
            .EndDoc()
        End With
        Me.Cursor = System.Windows.Forms.Cursors.Default
        ' The preview opens modally; execution then continues into Validate, which disposes the
        ' form.
        frmV.ShowDialog()
' Reached after success and after errors. Resume Next stops a failure during cleanup from jumping
' back to Err.
Validate:
        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.Default
        frmV.Dispose()

        Exit Sub
Err:
        ' After the error is reported, control goes to Validate so the cursor is restored and the
        ' preview form is released.
        ErrorProc("cmdFreeTypeList_Click")
        GoTo Validate
        Resume Next
    End Sub

    ''' <summary>
    ''' Prints one row per RefKPType with the summed Price * Qty of matching lines, then a grand
    ''' total row.
    ''' </summary>
    Private Sub cmdKPortFree_Click(sender As System.Object, e As System.EventArgs) Handles cmdKPortFree.Click
        On Error GoTo Err
        Dim rs As FitsRS
        Dim hdaPrinter As Object
        ' The dates are kept as the raw text box contents, passed to QuotDate as typed, and
        ' printed verbatim in the period line.
        Dim vSDate As Object = txtDateB.Text
        Dim vEDate As Object = txtDateE.Text

        Dim frmV As New frmVSPBlank

        hdaPrinter = GetSetting("AP7", "KP", "CPrinter", "")
        ' Only the stored printer setting is consulted here; txtPrinter is not used by this
        ' report.
        If Not frmV.IsPrinterInstalled(hdaPrinter) Then
        Else
            frmV.vsp.Device = hdaPrinter
        End If

        frmV.ResetPage(5, "")
        With frmV.vsp
            .MarginLeft = 300
            .MarginRight = 300
            .PhysicalPage = False
            .TableSep = "#;"
            .StartDoc()

            If .PageWidth > 5000 Then .Columns = 2
            Dim htmp2 As Object
            Dim hKPName As Object
            .FontSize = 12
            .FontBold = True
            .TextAlign = VSPrinter8Lib.TextAlignSettings.taCenterMiddle
            htmp2 = bmBase._T("部門招待統計表", "")
            .Paragraph = htmp2
            frmV.fvHeader = htmp2
            frmV.AddFGLine(htmp2)
            .CurrentY += 150
            .FontSize = 9
            .FontBold = False
            .TextAlign = VSPrinter8Lib.TextAlignSettings.taLeftMiddle
            htmp2 = bmBase._T("統計期間", "") & ": " & vSDate & bmBase._T(" 至 ", "") & vEDate
            .Paragraph = htmp2
            frmV.AddFGLine(htmp2)
            .CurrentY += 150
            .LineSpacing = 120
            .SpaceBefore = 50
            .TableSep = "#;"
            .FontBold = False
            .FontSize = 10
            ' "^" centres the middle column; "<" and ">" align left and right.
            Dim hFmt1 As Object = "<1400#^700#>1200;"
            Dim hTitle As Object = bmBase._T("廚房部門#代號#招待金額;", "")

            ' The header row is printed with a yellow shade before any data rows.
            .AddTable(hFmt1, "", hTitle, "", System.Drawing.Color.Yellow, True)
            frmV.AddFGLine(hTitle)
            Dim hKPtyp As Object
            Dim hSumPrc As Object
            Dim hRowSum As Object
            vSQL = "SELECT RefKPType as KPtype "
            vSQL = vSQL & "   , Sum(Price * Qty) as SumAmt"
            vSQL = vSQL & " From ORDERI"

            vSQL = vSQL & " Where OrderDate >= " & goFC.QuotDate(vSDate)
            vSQL = vSQL & "   AND OrderDate <= " & goFC.QuotDate(vEDate)
            '折扣不能有負屬性
            vSQL = vSQL & " And ( Price > 0 And Amt = 0 ) "
            vSQL = vSQL & " GROUP BY RefKPType"
            vSQL = vSQL & " ORDER BY RefKPType"
            rs = goFC.Execute(vSQL, 0)

            While Not rs.EOF
                hKPtyp = rs("KPtype") & ""
                hSumPrc = bmBase.ValFS(rs("SumAmt") & "")
                ' hRowSum starts as Nothing, which late-bound addition treats as zero, so amounts
                ' 100 then 250 accumulate to 350.
                hRowSum = hRowSum + hSumPrc
                ' If the KPTYPE description lookup fails, the name becomes the type code followed
                ' by the translated suffix, e.g. code "2" prints as "2" plus that suffix.
                If Not bmADODB.GetCodeDscp("KPTYPE", hKPtyp, hKPName, "", Nothing) Then hKPName = hKPtyp & bmBase._T("廚房", "")
                htmp2 = hKPName & "#"
                htmp2 = htmp2 & hKPtyp & "#"
                htmp2 = htmp2 & bmBase.FormatFS(hSumPrc, gAmtFmt) & ";"
                .AddTable(hFmt1, hTitle, htmp2, System.Drawing.Color.Yellow, "", True)

                frmV.AddFGLine(htmp2)
                rs.MoveNext()
            End While
            ' The total row leaves the code column empty and formats the accumulated sum with
            ' gAmtFmt.
            htmp2 = bmBase._T("合計:", "") & "#"
            htmp2 = htmp2 & "" & "#"
            htmp2 = htmp2 & bmBase.FormatFS(bmBase.ValFS(hRowSum), gAmtFmt) & ";"
            .AddTable(hFmt1, hTitle, htmp2, System.Drawing.Color.Yellow, "", True)
            frmV.AddFGLine(htmp2)
            .CurrentY += 200
            .EndDoc()

        End With

        frmV.ShowDialog()
Validate:
        On Error Resume Next
        ' Restores the default cursor on both the success path and the error path.
        Me.Cursor = System.Windows.Forms.Cursors.Default
        frmV.Dispose()
        Exit Sub
Err:
        ErrorProc("cmdKPortFree_Click")
        GoTo Validate
        Resume Next
    End Sub

End Class
