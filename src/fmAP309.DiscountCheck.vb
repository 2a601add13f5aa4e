' Builds two printable reports from the date range typed into txtDateB and txtDateE. Each report
' is laid out in a frmVSPBlank preview, whose VSPrinter document is filled one table row at a time
' and then shown modally. The discount report reads discounted checks from OCHECK and lists each
' one with its order items from ORDERI. It inserts a subtotal row whenever the check date changes
' and ends with a grand total. The voucher report walks the rows of fgSItem, optionally only the
' selected ones, and prints per-date quantity and amount sums from ORDERI for each item name.
' Every printed row is also passed to AddFGLine, so both outputs carry the same lines.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Public Class fmAP309
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each check is printed as soon as it is read. Running counters therefore carry one date's
    ''' figures until a new date appears; the state shared across loop passes is vSumID (the current
    ''' date), vDayDisc, vQty1, vQty2 and vTotalDisc.
    ''' </summary>
    Private Sub cmdDiscountCheck_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles cmdDiscountCheck.Click
        On Error GoTo PROC_ERR

        Dim vDateB, vDateE As Object
        Dim vItemType As Object
        Dim vKey As Object
        Dim rs, rs1 As FitsRS

        ' The dates are used exactly as typed: they are quoted through QuotDate for the queries
        ' and printed unchanged in the period line.
        vDateB = txtDateB.Text : vDateE = txtDateE.Text

        Dim frmP As New frmVSPBlank
        With frmP

            Dim vRep_ID As Object

            .ResetPage(10, "")

            vRep_ID = _T("帳單折扣分析表", "")
            frmP.fvHeader = vRep_ID
            frmP.AddFGLine(vRep_ID)

            frmP.fvProgID = App.EXEName & "C1"
            ' With TableSep set to "#;", a # separates cells and a ; ends a row, which is how
            ' every row string below is built.
            frmP.vsp.TableSep = "#;"

            Dim vspTable, vspHead As Object
            Dim vQty, vItemName As Object
            Dim vAmt, vDisc As Object
            Dim vVIP As Object
            Dim vSumID As Object
            Dim vRemark As Object
            Dim vCheckDate As Object
            Dim vTotalDisc As Object
            Dim vQty1, vQty2, vDayDisc As Object

            With .vsp
                .StartDoc()
                .FontSize = 12
                .MarginBottom = 720 : .MarginTop = 600

                .TextAlign = VSPrinter8Lib.TextAlignSettings.taJustBottom
                vRep_ID = gStoreID & _T("-帳單折扣分析表", "")
                .Paragraph = vRep_ID
                frmP.AddFGLine(vRep_ID)

                .FontSize = 11
                vRep_ID = _T("營業期間: ", "") & vDateB & _T(" 至 ", "") & vDateE
                .Paragraph = vRep_ID
                frmP.AddFGLine(vRep_ID)

                .CurrentY = .CurrentY + 100 : .FontBold = False

                ' These are five columns matching the header: ^ centers, < left-aligns and >
                ' right-aligns, and each number is a column width.
                vspTable = "^1400#<1500#>1000#>1000#<4500;"
                vspHead = _T(" 日期#帳單號#結帳額#折 扣# 備註 會員編號 / 明 細(不含S2/A1);", "")
                .AddTable(vspTable, "", vspHead, "", Drawing.Color.Yellow, True)
                vRep_ID = vspHead : frmP.AddFGLine(vRep_ID)


                vTotalDisc = 0 : vDayDisc = 0 : vSumID = ""

                vSQL = "  Select * From OCHECK "

                vSQL = vSQL & " Where CheckDate >= " & FitsDB.goFC.QuotDate(vDateB)
                vSQL = vSQL & "   AND CheckDate <= " & FitsDB.goFC.QuotDate(vDateE)
                vSQL = vSQL & "   AND discount <> 0 "
                ' Rows come ordered by CheckNo, not by date. The date-change test below writes a
                ' subtotal on every change between consecutive rows, so a date forms a single
                ' block only when its check numbers are consecutive.
                vSQL = vSQL & " ORDER BY CheckNo "
                rs = FitsDB.goFC.Execute(vSQL, 0)

                Do While Not rs.EOF
                    vCheckDate = rs("CheckDate") & ""
                    vKey = rs("CheckNo") & ""
                    vAmt = ValFS(rs("CheckAmt") & "")
                    vDisc = ValFS(rs("Discount") & "")
                    vVIP = rs("VIPNo") & ""
                    vRemark = rs("Remark") & ""

                    ' An empty vSumID marks the first row, which seeds the current date without
                    ' writing a subtotal.
                    If vSumID = "" Then
                        vSumID = vCheckDate
                        vQty1 = 0 : vQty2 = 0 : vDayDisc = 0
                    ElseIf vCheckDate <> vSumID Then

                        ' This writes the finished day's totals before the counters are reset for
                        ' the new date. vDayDisc is that day's discount sum, vQty2 counts all listed
                        ' items and vQty1 counts S1 and SN items.
                        vRep_ID = vSumID & "#" : vRep_ID = vRep_ID & _T("日折扣總額:", "") & vDayDisc & "#"
                        vRep_ID = vRep_ID & _T("單品小計:", "") & vQty2 & _T(", 主餐(S1)日小計:", "") & vQty1 & ";"
                        .AddTable("^1400#^3500#^4500;", vspHead, vRep_ID, Drawing.Color.Yellow, "", True)
                        frmP.AddFGLine(vRep_ID)

                        vSumID = vCheckDate
                        vQty1 = 0 : vQty2 = 0 : vDayDisc = 0
                    End If

                    ' vTotalDisc sums the discounts of every day and is printed as the grand total.
                    vTotalDisc = vTotalDisc + vDisc
                    ' Example: checks of one date with discounts 50 and 30 leave vDayDisc at 80
                    ' for that date's subtotal, while the grand total keeps growing across dates.
                    vDayDisc = vDayDisc + vDisc

                    vRep_ID = vCheckDate & "#" : vRep_ID = vRep_ID & vKey & "#" : vRep_ID = vRep_ID & vAmt & "#"
                    vRep_ID = vRep_ID & vDisc & "#"

                    ' The VIP number is appended to the remark only when the check has one.
                    If vVIP = "" Then
                        vRep_ID = vRep_ID & "  " & vRemark & ";"
                    Else
                        vRep_ID = vRep_ID & "  " & vRemark & " " & "VIP:" & vVIP & ";"
                    End If

                    .AddTable(vspTable, vspHead, vRep_ID, Drawing.Color.Yellow, "", True)
                    frmP.AddFGLine(vRep_ID)

                    ' Fetches the item lines of this check, leaving out types S2, S3, SX and A1.
                    vSQL = "Select * from orderi "
                    vSQL = vSQL & "  where refCheckNo = " & QuotStr(vKey, False)
                    vSQL = vSQL & "  and ItemType <> 'S2' "
                    vSQL = vSQL & "  and ItemType <> 'S3' "
                    vSQL = vSQL & "  and ItemType <> 'SX' "
                    vSQL = vSQL & "  and ItemType <> 'A1' "

                    rs1 = FitsDB.goFC.Execute(vSQL, 0)

                    Do While Not rs1.EOF
                        vItemName = rs1("ItemName") & ""
                        vItemType = rs1("ItemType") & ""
                        vQty = ValFS(rs1("Qty") & "")
                        ' The four leading separators leave the first four cells empty, so the
                        ' item name and quantity fall in the remark column under their check row.
                        vRep_ID = "####" : vRep_ID = vRep_ID & vItemName & " x " & vQty & ";"

                        ' Example: an S1 item of quantity 2 plus another item of quantity 1 give
                        ' vQty1 = 2 and vQty2 = 3.
                        Select Case vItemType
                            Case "S1", "SN"
                                vQty1 = vQty1 + vQty
                                vQty2 = vQty2 + vQty
                            Case Else
                                vQty2 = vQty2 + vQty
                        End Select

                        .AddTable(vspTable, vspHead, vRep_ID, Drawing.Color.Yellow, "", True)
                        frmP.AddFGLine(vRep_ID)

                        rs1.MoveNext()
                    Loop

                    rs.MoveNext()
                Loop

                ' The loop writes a day subtotal only on a date change, so the last date's totals
                ' are written here after the loop ends.
                vRep_ID = vSumID & "#" : vRep_ID = vRep_ID & _T("日折扣總額:", "") & vDayDisc & "#"
                vRep_ID = vRep_ID & _T("單品小計:", "") & vQty2 & _T(", 主餐(S1)日小計:", "") & vQty1 & ";"
                .AddTable("^1400#^3500#^4500;", vspHead, vRep_ID, Drawing.Color.Yellow, "", True)
                frmP.AddFGLine(vRep_ID)

                ' Builds "##label#total;", which places the label under the checkout-amount column
                ' and the grand total under the discount column.
                vRep_ID = "" : vRep_ID = vRep_ID & "#" : vRep_ID = vRep_ID & _T("#合計#", "")
                vRep_ID = vRep_ID & vTotalDisc & ";"
                .AddTable(vspTable, vspHead, vRep_ID, Drawing.Color.Yellow, "", True)
                frmP.AddFGLine(vRep_ID)

                .CurrentY = .CurrentY + 150
                frmP.AddFGLine("")

            End With

            frmP.vsp.EndDoc()
        End With

        ' The cursor is reset before the preview opens, since ShowDialog blocks until the preview
        ' is closed.
        Me.Cursor = Cursors.Default : frmP.ShowDialog()

PROC_EXIT:
        On Error Resume Next
        Me.Cursor = Cursors.Default
        Exit Sub

PROC_ERR:
        ' Any runtime error jumps here. ErrorProc receives the handler name, and control resumes
        ' at PROC_EXIT so the cursor is still reset.
        ErrorProc("cmdDiscountCheck_Click")
        Resume PROC_EXIT
        Resume Next
    End Sub

    ''' <summary>
    ''' Each printed item gets its own header and block of rows: one row per order date, then a
    ''' total row for that item.
    ''' </summary>
    Private Sub cmdPrintSItem_Click(eventSender As System.Object, eventArgs As System.EventArgs) Handles cmdPrintSItem.Click
        On Error GoTo PROC_ERR

        Dim k1 As Object
        Dim vItem, vDate As Object
        Dim vMsg As String
        Dim vDateB, vDateE As Object
        Dim rs As FitsRS

        vDateB = txtDateB.Text : vDateE = txtDateE.Text
        

        ' The loop below starts at row 1, so a grid with one row or fewer has no items. In that
        ' case a message is shown and no preview is built.
        If fgSItem.Rows <= 1 Then
            vMsg = _T("無折價項目..", "")
            DisplblMsg(lblMsg, vMsg, 0)
            GoTo PROC_EXIT
        End If

        Dim frmP As New frmVSPBlank
        With frmP

            Dim strCellData As Object
            Dim strHead, strTable As Object
            Dim vTotalCnt, vTotalQty, vTotalAmt As Object
            Dim vQtyx, vAmtx As Object

            .ResetPage(10, "")

            .fvHeader = _T("折價卷抵用統計表", "")
            .fvProgID = App.EXEName & "C"

            .vsp.TableSep = "#;"
            .AddFGLine(.fvHeader)
            With .vsp
                .StartDoc()
                .CurrentY = .CurrentY + 200
                .TextAlign = VSPrinter8Lib.TextAlignSettings.taJustBottom

                .Paragraph = _T("統計期間: ", "") & vDateB & _T(" 至 ", "") & vDateE

                frmP.AddFGLine(_T("統計期間: ", "") & vDateB & _T(" 至 ", "") & vDateE)
                For k1 = 1 To fgSItem.Rows - 1
                    ' When chkSItemSelect is checked, unselected rows are skipped; when it is
                    ' unchecked, every row is printed.
                    If chkSItemSelect.Checked And Not fgSItem.IsSelected(k1) Then GoTo NEXT_Lx

                    ' Each item block starts lower on the page with its own copy of the column
                    ' header.
                    .CurrentY = .CurrentY + 500 : .FontBold = False
                    .FontSize = 11
                    strTable = "^2500#^1500#>1000#>1500;"
                    strHead = _T(" 項目名稱#日期#數量#總金額;", "")
                    .AddTable(strTable, "", strHead, "", Drawing.Color.Yellow, True)
                    frmP.AddFGLine(strHead)

                    ' The item name is read from column 3 and matched exactly against ItemName in
                    ' ORDERI.
                    vItem = fgSItem.Item(k1, 3)

                    vSQL = "Select i.ItemName, i.OrderDate "
                    vSQL = vSQL & " , Sum(i.Qty) as SumQty"
                    vSQL = vSQL & "   , Sum(i.Amt) as SumAmt"
                    vSQL = vSQL & " From ORDERI i"
                    vSQL = vSQL & " Where i.ItemName = " & QuotStr(vItem, False)
                    vSQL = vSQL & "   AND OrderDate >= " & FitsDB.goFC.QuotDate(vDateB)
                    vSQL = vSQL & "   AND OrderDate <= " & FitsDB.goFC.QuotDate(vDateE)
                    ' Grouping by name and date yields one row per date, with the quantity and
                    ' amount summed.
                    vSQL = vSQL & " GROUP By i.ItemName, i.OrderDate "
                    vSQL = vSQL & " ORDER BY i.ItemName, i.OrderDate "

                    rs = FitsDB.goFC.Execute(vSQL, 0)


                    ' An item with no orders in the range still gets a single row marked as having
                    ' no data.
                    If rs.EOF Then
                        strCellData = vItem & "#" : strCellData = strCellData & _T("無資料#", "")
                        strCellData = strCellData & "#" : strCellData = strCellData & ";"
                        .AddTable(strTable, strHead, strCellData, Drawing.Color.Yellow, "", True)
                        frmP.AddFGLine(strCellData)
                    Else
                        ' The counters restart for each item, so every total row covers only that
                        ' item's dates.
                        vTotalCnt = 0 : vTotalQty = 0 : vTotalAmt = 0

                        Do While Not rs.EOF
                            vTotalCnt = vTotalCnt + 1
                            vDate = rs("OrderDate")
                            vQtyx = ValFS(rs("SumQty") & "")
                            vAmtx = ValFS(rs("sumAmt") & "")
                            vTotalQty = vTotalQty + vQtyx : vTotalAmt = vTotalAmt + vAmtx
                            ' The item name is printed only on the first date row; later rows
                            ' start with an empty cell.
                            If vTotalCnt = 1 Then
                                strCellData = vItem & "#"
                            Else
                                strCellData = "#"
                            End If
                            strCellData = strCellData & vDate & "#"
                            strCellData = strCellData & vQtyx & "#"
                            strCellData = strCellData & vAmtx & ";"

                            .AddTable(strTable, strHead, strCellData, Drawing.Color.Yellow, "", True)
                            frmP.AddFGLine(strCellData)

                            rs.MoveNext()
                        Loop
                        ' Example: dates with quantity 3 for 150 and quantity 2 for 100 give a
                        ' total row of 5 and 250.
                        strCellData = vItem & "#"
                        strCellData = strCellData & _T("合計: ", "") & "#"
                        strCellData = strCellData & vTotalQty & "#"
                        strCellData = strCellData & vTotalAmt & ";"

                        .AddTable(strTable, strHead, strCellData, Drawing.Color.Yellow, "", True)
                        frmP.AddFGLine(strCellData)
                    End If
NEXT_Lx:
                Next

                .EndDoc()
            End With

            frmP.ShowDialog()
        End With

PROC_EXIT:
        On Error Resume Next
        Exit Sub

PROC_ERR:
        ' Errors are reported under this handler's name through ErrorProc, and the method leaves
        ' through PROC_EXIT.
        ErrorProc("cmdPrintSItem_Click")
        Resume PROC_EXIT
        Resume Next
    End Sub
End Class
