' Builds two previewed reports from order history over the date range typed into txtDateB and
' txtDateE. The discount report reads discounted order lines joined to their checks and asks
' GetItemPrice for each item's undiscounted price. It stages every line in the grid fgTemp while
' keeping running totals, then prints the staged rows and a totals row into a frmVSPBlank
' document. The category check lists each sold item name and type pair, flagging pairs the menu no
' longer holds and names sold under more than one type. Each printed paragraph and table row is
' also passed to AddFGLine.
Imports VB = Microsoft.VisualBasic
Imports ADODB
Imports AxVSPrinter8Lib
Imports VSPrinter8Lib


Partial Public Class fmAP309
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reports every order line whose price type starts with D or T, with its original price,
    ''' charged price and resulting discount. Errors jump to ErrHandler2, which reports through
    ''' ErrorProc and resumes at ErrHandler to restore the cursor; the normal path also falls into
    ''' ErrHandler once the preview closes.
    ''' </summary>
    Private Sub cmdItemDiscountCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdItemDiscountCheck.Click
        On Error GoTo ErrHandler2
        '單品折扣分析表
        Dim rs As FitsRS
        Dim vBD As Object = txtDateB.Text
        Dim vED As Object = txtDateE.Text

        Dim frm As New frmVSPBlank
        frm.ResetPage(12, "")
        Dim vTitle As Object = _T("單品折扣分析表")
        frm.fvHeader = vTitle
        frm.AddFGLine(vTitle)
        frm.fvProgID = App.EXEName & "C1"
        ' "#" separates cells and ";" ends a row in every table string built below.
        frm.vsp.TableSep = "#;"
        With frm.vsp
            .StartDoc()
            .FontSize = 12
            .MarginBottom = 12 * 60
            .MarginTop = 10 * 60
            .TextAlign = TextAlignSettings.taJustMiddle
            vTitle = bmBK3.gStoreID & _T("-單品折扣分析表")
            .Paragraph = vTitle
            frm.AddFGLine(vTitle)
            .FontSize = 11
            vTitle = _T("營業期間: ") & vBD & _T(" 至 ") & vED
            .Paragraph = vTitle
            frm.AddFGLine(vTitle)
            .CurrentY = .CurrentY + 100

            .FontBold = False
            Dim vTS, vTH As Object
            Dim vOrderDate, vITemName, vPName, vCQty, vItemPrice As Object
            Dim vCheckAmtTotal, vCustTotal, vSumAmt, vAmt, vPriceCap, vRemark As Object
            Dim vRefCheckNo, vLastCheckNo, vSumCheckAmt, vSumcheckAmt2, vPriceType As Object
            Dim vi, vq, vTypeNo As Object
            Dim vSumDiscount, vDiscount, vSumQty, vKey As Object
            Dim vNoPriceDiscount As Object
            ' Each of the nine columns has an alignment mark and a width, so the header in vTH and
            ' every data row must keep nine cells.
            vTS = "^1350#<1500#>950#>700#<3200#>700#>700#>700#>800;"
            vTH = _T(" 日期#帳單號#消費額#客數# 品項名稱-價別#原價#單價#數量#折價;")
            .AddTable(vTS, "", vTH, , Color.Yellow, True)
            vTitle = vTH
            frm.AddFGLine(vTitle)

            vSumCheckAmt = 0
            vSumQty = 0
            vSumAmt = 0
            vSumcheckAmt2 = 0
            vLastCheckNo = ""
            vSumDiscount = 0
            ' Row 0 of fgTemp stays as the header, so staged lines start at row 1: a key in column
            ' 0, the price caption in column 1, then the printed cells in columns 2 to 10.
            fgTemp.Rows = 1
            fgTemp.Cols = 12
            '先算出所有項目折扣合計 place into fgTemp
            vSQL = " select o.checkAmt,o.CustTotal, i.* "
            vSQL = vSQL & "  from orderi i left join ocheck o on i.refcheckno = o.checkno"
            vSQL = vSQL & " Where i.OrderDate >= " & FitsDB.goFC.QuotDate(vBD)
            vSQL = vSQL & "   AND i.OrderDate <= " & FitsDB.goFC.QuotDate(vED)
            vSQL = vSQL & "   AND i.RefCheckNo <> '' "
            vSQL = vSQL & "   AND (i.pricetype like 'D%' or i.pricetype like 'T%')"
            ' Ordering by check number within each date keeps all lines of one check adjacent,
            ' which the check-change test below relies on.
            vSQL = vSQL & " ORDER BY i.OrderDate, i.RefCheckNo, i.rno"
            rs = FitsDB.goFC.Execute(vSQL)
            While Not rs.EOF
                vOrderDate = rs!OrderDate & ""
                vRefCheckNo = rs!RefCheckNo & ""
                vITemName = rs!ItemName & ""
                vTypeNo = rs!TypeNo & ""
                vPriceCap = rs!PriceCap & ""
                vPriceType = rs!PriceType & ""
                vItemPrice = ValFS(rs!price & "")
                vCQty = ValFS(rs!Qty & "")
                vAmt = ValFS(rs!Amt & "")
                vRemark = rs!Remark & ""
                vCheckAmtTotal = ValFS(rs!CheckAmt & "")
                vCustTotal = ValFS(rs!CustTotal & "")

                ' Quantity is totalled in this first pass so the summary row can use it after all
                ' rows are printed.
                vSumQty = vSumQty + vCQty
                vSumAmt = vSumAmt + vAmt
                vPName = vITemName
                ' vNoPriceDiscount is passed ByRef and GetItemPrice can exit before assigning it,
                ' so it is blanked on failure to stop the previous row's original price from
                ' carrying over. Price types starting with T are priced as those with D.
                If GetItemPrice(vITemName, vTypeNo, vPriceType, vPriceCap, vNoPriceDiscount) = False Then vNoPriceDiscount = ""
                ' The check amount is counted and shown only on the first line of each check. For
                ' a check of 500 with three lines, the total gains 500 once and the two later rows
                ' print empty amount and customer cells.
                If vRefCheckNo <> vLastCheckNo Then
                    vSumcheckAmt2 = vSumcheckAmt2 + vCheckAmtTotal
                    vLastCheckNo = vRefCheckNo
                Else

                    vCheckAmtTotal = ""
                    vCustTotal = ""
                End If
                ' Discount is (original price − charged price) × quantity: original 120, charged
                ' 100 and quantity 2 give 240 − 200 = 40.
                vDiscount = ValFS(vNoPriceDiscount) * vCQty - vItemPrice * vCQty
                vSumDiscount = vSumDiscount + vDiscount
                ' The key joins the price caption padded to 20 characters, the date as YYYYMMDD
                ' and the check number with underscores; it sits in column 0 and is not printed.
                vKey = FixLenRight(vPriceCap, 20) & "_"
                vKey = vKey & FormatFS(vOrderDate, "YYYYMMDD") & "_"
                vKey = vKey & vRefCheckNo
                vTitle = vKey & vbTab
                vTitle = vTitle & vPriceCap & vbTab
                vTitle = vTitle & vOrderDate & vbTab
                vTitle = vTitle & vRefCheckNo & vbTab
                vTitle = vTitle & vCheckAmtTotal & vbTab '消費額
                vTitle = vTitle & vCustTotal & vbTab
                vTitle = vTitle & vPName & "-" & vPriceCap & vbTab
                vTitle = vTitle & vNoPriceDiscount & vbTab
                vTitle = vTitle & vItemPrice & vbTab
                vTitle = vTitle & vCQty & vbTab
                vTitle = vTitle & vDiscount
                fgTemp.AddItem(vTitle)

                rs.MoveNext()
            End While
            Dim vSumCheckAmtTotal As Object = 0, vTempSumQty As Object = 0, vTempSumDiscount As Object = 0
            ' The second pass prints the staged rows in grid order, joining cells from column 2
            ' onward with "#" and dropping the leading separator with Mid.
            For vi = 1 To fgTemp.Rows - 1
                vPriceCap = fgTemp.Item(vi, 1)
                vCheckAmtTotal = ValFS(fgTemp.Item(vi, 4))
                vCQty = ValFS(fgTemp.Item(vi, 9))
                vDiscount = ValFS(fgTemp.Item(vi, 10))
                vTitle = ""
                For vq = 2 To fgTemp.Cols - 1
                    vTitle = vTitle & "#" & fgTemp.Item(vi, vq)
                Next
                vTitle = Mid(vTitle, 2) & ";"
                vSumCheckAmtTotal = vSumCheckAmtTotal + vCheckAmtTotal
                vTempSumQty = vTempSumQty + vCQty
                vTempSumDiscount = vTempSumDiscount + vDiscount
                .AddTable(vTS, vTH, vTitle, Color.Yellow, "", True)
                frm.AddFGLine(vTitle)
            Next
            ' The totals row lines up with the nine columns: "合計" falls under the check number,
            ' the once-per-check amount total under the amount, and "小計" under the unit price. The
            ' quantity and discount totals from the first pass follow.
            vTitle = ""
            vTitle = vTitle & "#"
            vTitle = vTitle & _T("合計#")
            vTitle = vTitle & vSumcheckAmt2 & _T("####小計#") & vSumQty & "#" & vSumDiscount & ";"
            .AddTable(vTS, vTH, vTitle, Color.Yellow, "", True)
            frm.AddFGLine(vTitle)
            .CurrentY = .CurrentY + 150
            frm.AddFGLine("")

        End With
        ' The document is closed before the modal preview opens, and the cursor is reset only
        ' after the user closes it.
        frm.vsp.EndDoc()
        Me.Cursor = System.Windows.Forms.Cursors.Default
        frm.ShowDialog()
ErrHandler:
        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub
ErrHandler2:
        ErrorProc("cmdItemDiscountCheck_Click")
        Resume ErrHandler
    End Sub
    ''' <summary>
    ''' Finds an item's undiscounted unit price for a price type and returns it through pvItemPrice,
    ''' returning True only when a price was chosen. It returns False when the menu item row is
    ''' missing, when a plain D or T type has no menutype row, when the type matches no case, or on
    ''' error. In those cases pvItemPrice keeps whatever it held.
    ''' </summary>
    Public Function GetItemPrice(ByVal pvItemName As Object, ByVal pvTypeNo As Object, ByVal pvPriceType As Object _
                               , ByVal pvPriceCap As Object, ByRef pvItemPrice As Object) As Object
        On Error GoTo ErrHandler2
        GetItemPrice = False
        Dim rs As FitsRS
        Dim vP1 As Object, vP2 As Object, vP3 As Object
        Dim vP2c As Object, vP3c As Object
        '先取單品原價
        vSQL = "Select * from menuitem where itemname = " & QuotStr(pvItemName)
        vSQL = vSQL & " and typeno = " & pvTypeNo
        rs = FitsDB.goFC.Execute(vSQL)
        If rs.EOF Then Exit Function
        vP1 = ValFS(rs!Price1 & "")
        vP2 = ValFS(rs!price2 & "")
        vP3 = ValFS(rs!price3 & "")
        ' Types 1, 2 and 3, with or without a D or T prefix, pick Price1, Price2 or Price3
        ' directly; other values such as D4 end with False.
        Select Case pvPriceType
            Case "1", "D1", "T1"
                pvItemPrice = vP1
            Case "2", "D2", "T2"
                pvItemPrice = vP2
            Case "3", "D3", "T3"
                pvItemPrice = vP3
            Case "D", "T" '折價
                vSQL = "Select * from menutype where typeno = " & QuotStr(pvTypeNo)
                rs = FitsDB.goFC.Execute(vSQL)
                If rs.EOF Then Exit Function
                vP2c = rs!Price2Cap & ""
                vP3c = rs!Price3Cap & ""
                ' For a plain D or T, Price1 is the default. Price2 applies when the order's
                ' caption contains the type's Price2Cap text, ignoring case, and Price3 when it
                ' contains Price3Cap. Price3 is tested last, so it wins if both match. Empty
                ' captions are skipped, since an empty search text would match any caption.
                pvItemPrice = vP1
                If vP2c <> "" Then
                    If InStr(1, pvPriceCap, vP2c, CompareMethod.Text) > 0 Then pvItemPrice = vP2
                End If
                If vP3c <> "" Then
                    If InStr(1, pvPriceCap, vP3c, CompareMethod.Text) > 0 Then pvItemPrice = vP3
                End If
            Case Else
                Exit Function
        End Select
        GetItemPrice = True
ErrHandler:
        On Error Resume Next
        Exit Function
ErrHandler2:
        ErrorProc("fmBK0309_GetItemPrice")
        Resume ErrHandler
    End Function
    ''' <summary>
    ''' Lists item name and type pairs sold in the date range that no longer exist under that type
    ''' in MenuItem or that share a name with another type. The list is previewed on the printer
    ''' named in setting AP7/KP/CPrinter.
    ''' </summary>
    Private Sub cmdItemMenuTypeCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdItemMenuTypeCheck.Click
        On Error GoTo ErrHandler2
        Dim frm As frmVSPBlank
        Dim rs As FitsRS
        Dim vMsg As String = ""
        Dim vKPrinter As Object
        vKPrinter = GetSetting("AP7", "KP", "CPrinter", "")
        frm = New frmVSPBlank

        '沒有設過印表機
        If frm.IsPrinterInstalled(vKPrinter) = False Then
            vMsg = "帳單印表機未安裝:" & vKPrinter
            MsgBox(vMsg, MsgBoxStyle.Information)
            Exit Sub
        End If

        frm.vsp.Device = vKPrinter
        Me.Cursor = Cursors.WaitCursor
        frm.vsp.Preview = True

        Dim vBDT, vEDT As String
        Dim vTS, vTH As Object
        Dim vCTItemName As String
        Dim vTD As Object
        Dim vLastTypeNo As String
        vBDT = txtDateB.Text
        vEDT = txtDateE.Text
        Dim vTypeName As String
        Dim vCTTypeNo As String = Me.fgType.Item(Me.fgType.Row, 1)
        vTypeName = Me.fgType.Item(Me.fgType.Row, 2)
        ' Distinct pairs ordered by ItemName put every type an item was sold under next to each
        ' other, which the duplicate test depends on.
        vSQL = "select distinct ItemName, TypeNo  from orderi "
        vSQL = vSQL & " where OrderDate >= " & FitsDB.goFC.QuotDate(vBDT)
        vSQL = vSQL & " AND OrderDate <= " & FitsDB.goFC.QuotDate(vEDT)

        vSQL = vSQL & " order by ItemName, TypeNo "
        Dim rs2 As FitsRS
        Dim vT1, vT2 As Object
        rs = FitsDB.goFC.Execute(vSQL)

        frm.ResetPage(3, "")
        With frm.vsp
            .LineSpacing = 110

            .StartDoc()
            .TableSep = "#;"
            .FontSize = 12
            .FontBold = True
            .TextAlign = TextAlignSettings.taJustMiddle
            vTD = "類別差異檢查表"
            .Paragraph = vTD
            frm.AddFGLine(vTD)
            .CurrentY = .CurrentY + 150
            frm.AddFGLine("")
            .FontSize = 9
            .FontBold = False
            vTD = "期間: " & vBDT & "-" & vEDT
            .Paragraph = vTD
            frm.AddFGLine(vTD)
            .CurrentY = .CurrentY + 100
            frm.AddFGLine("")
            .TextAlign = TextAlignSettings.taJustMiddle
            .TableBorder = TableBorderSettings.tbAll
            vTS = "<2000#<1600;"
            vTH = "項目名稱#備註;"
            vTD = vTH
            .AddTable(vTS, "", vTH)
            frm.AddFGLine(vTH)
            vLastTypeNo = 0
            ' "_X_" marks that no previous row exists yet, so the first pair is never compared.
            vT1 = "_X_"
            vT2 = "_X_"
            While Not rs.EOF
                vCTItemName = rs!ItemName & ""
                vCTTypeNo = rs!TypeNo & ""
                ' Rows named "------" jump straight to NextRec, leaving vT1 and vT2 on the last
                ' real item so the comparison chain continues across them.
                If vCTItemName = "------" Then
                    GoTo NextRec
                End If

                vSQL = "Select * from MenuItem "
                vSQL = vSQL & " Where TypeNo = " & vCTTypeNo
                vSQL = vSQL & "  And ItemName = " & QuotStr(vCTItemName)
                rs2 = FitsDB.goFC.Execute(vSQL)
                If rs2.EOF Then
                    vTD = ""
                    vTD = vTD & vCTItemName & "#"
                    vTD = vTD & "已不在類別:" & vCTTypeNo & "內" & ";"
                    .AddTable(vTS, vTH, vTD, , , True)
                    frm.AddFGLine(vTD)
                End If

                ' A name equal to the previous row's name means the item was sold under two types;
                ' the row shows current/previous, so an item in types 3 and 5 prints "5/3". A name
                ' under three types prints two lines, each against the type just before it.
                If vT1 = "_X_" Then
                ElseIf vCTItemName = vT1 Then
                    vTD = ""
                    vTD = vTD & vCTItemName & "#"
                    vTD = vTD & "重覆類別> " & vCTTypeNo & "/" & vT2 & ";"
                    .AddTable(vTS, vTH, vTD, , , True)
                    frm.AddFGLine(vTD)
                End If

                vT1 = vCTItemName
                vT2 = vCTTypeNo
NextRec:
                rs.MoveNext()
            End While

            .FontSize = 10
            .FontBold = True
            .CurrentY = .CurrentY + 100
            .EndDoc()
        End With
        Me.Cursor = Cursors.Default
        frm.ShowDialog()

ErrHandler:
        On Error Resume Next
        Me.Cursor = Cursors.Default
        Exit Sub
ErrHandler2:
        ErrorProc("fmBK0309_cmdItemMenuTypeCheck_Click")
        Resume ErrHandler
    End Sub
End Class
