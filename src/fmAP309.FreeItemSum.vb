' Builds two printable reports of complimentary order lines, meaning rows in orderi whose price is
' positive but whose charged amount is zero, for the date range typed into txtDateB and txtDateE.
' One report groups them by item name and the other by ordering user and remark. Each report
' queries through goFC and writes a title, the period and a table into a new frmVSPBlank's vsp
' control. Every printed line is also passed to frmR.AddFGLine, and the form is then shown
' modally. A third handler appends the lines of a text file to an output file, each prefixed with
' the current time.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class fmAP309
    Inherits System.Windows.Forms.Form

	'單品招待統計表
    Private Sub cmdFreeItemSum_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles cmdFreeItemSum.Click

        ' Any runtime error goes to ErrHand, which reports it through ErrorProc and resumes at
        ' ErrExit so the wait cursor is always restored.
        On Error GoTo ErrHand

        Dim lsPrinter
        Dim frmR As New frmVSPBlank
        Dim aRS As FitsRS

        frmR.ResetPage(5, "")

        ' The printer name comes from the stored setting AP7/KP/CPrinter. If it is empty or not
        ' installed, the empty If branch leaves vsp on its default device.
        lsPrinter = GetSetting("AP7", "KP", "CPrinter", "")
        If Not frmR.IsPrinterInstalled(lsPrinter) Then
        Else
            frmR.vsp.Device = lsPrinter
        End If

        ' With this separator, "#" divides cells and ";" ends a row in every AddTable string built
        ' below.
        frmR.vsp.TableSep = "#;"
        Cursor = Cursors.WaitCursor
        frmR.vsp.Preview = True

        Dim lsDateB As Object = txtDateB.Text
        Dim lsDateE As Object = txtDateE.Text
        Dim lsTmp, lsTmp2, lsItemName


        '報表顯示
        vSQL = "select  ItemName , sum(Qty) as SumQty , sum(qty * price) as SumAmt from orderi "
        ' Both date bounds are inclusive and are quoted by goFC.QuotDate, so the typed text must
        ' be something QuotDate accepts.
        vSQL = vSQL & " where OrderDate >= " & goFC.QuotDate(lsDateB)
        vSQL = vSQL & " AND OrderDate <= " & goFC.QuotDate(lsDateE)

        ' A complimentary line has a list price but was charged nothing. SumAmt therefore values
        ' free items at list price, so 3 items at 50 give 150.
        vSQL = vSQL & " And ( Price > 0 And Amt = 0 ) "

        ' Lines with zero quantity are dropped so they add nothing to the counts.
        vSQL = vSQL & " And Qty <> 0 "

        vSQL = vSQL & " Group by ItemName "
        vSQL = vSQL & " Order By ItemName "

        aRS = goFC.Execute(vSQL, 0)

        With frmR.vsp
            .MarginLeft = 0
            .MarginRight = 0
            .PhysicalPage = False
            .StartDoc()
            ' On wide pages the table flows into two columns. Columns is set back to 1 just before
            ' EndDoc.
            If .PageWidth > 5000 Then .Columns = 2
            .FontSize = 12
            .FontBold = True
            .TextAlign = VSPrinter8Lib.TextAlignSettings.taCenterBottom
            lsTmp = _T("單品招待統計表", "")
            frmR.fvHeader = lsTmp
            .Paragraph = lsTmp
            frmR.AddFGLine(lsTmp)
            .CurrentY = .CurrentY + 150
            .FontSize = 9
            .FontBold = False
            lsTmp = _T("期間", "") & ": " & lsDateB & " - " & lsDateE
            .Paragraph = lsTmp
            frmR.AddFGLine(lsTmp)
            .CurrentY = .CurrentY + 100
            .TextAlign = VSPrinter8Lib.TextAlignSettings.taCenterBottom
            .TableBorder = VSPrinter8Lib.TableBorderSettings.tbAll
            .LineSpacing = 120
            .SpaceBefore = 70
            frmR.AddFGLine("")

            ' The three cell widths are: item name left-aligned, then quantity and amount
            ' right-aligned. Each row string must have exactly three cells to match.
            Dim lsColFmt As Object = "<2000#>700#>900;"
            lsTmp2 = _T("項目名稱#數量#金額;", "")
            lsTmp = lsTmp2
            .AddTable(lsColFmt, "", lsTmp2)
            frmR.AddFGLine(lsTmp)


            Dim llZQty As Object = 0
            Dim llZAmt As Object = 0
            Dim llfQty As Object
            Dim llfAmt As Object

            While Not aRS.EOF
                lsItemName = CStr(aRS("ItemName") & "")
                ' Appending "" turns a null field into an empty string before ValFS converts it to
                ' a number.
                llfQty = ValFS(CStr(aRS("SumQty") & ""))
                llfAmt = ValFS(CStr(aRS("SumAmt") & ""))

                lsTmp = ""
                lsTmp = lsTmp & lsItemName & "#"
                lsTmp = lsTmp & llfQty & "#"
                lsTmp = lsTmp & llfAmt & ";"
                ' Each row is added as its own AddTable call, with the header text passed again
                ' alongside it.
                .AddTable(lsColFmt, lsTmp2, lsTmp, "", "", True)
                frmR.AddFGLine(lsTmp)

                ' These are running totals over all items, printed after the loop.
                llZQty = llZQty + llfQty
                llZAmt = llZAmt + llfAmt

                aRS.MoveNext()
            End While
            .CurrentY = .CurrentY + 200
            frmR.AddFGLine("")

            .FontSize = 12
            ' The quantity total prints unformatted, while the amount total uses the shared
            ' gAmtFmt format.
            lsTmp = _T("總數量", "") & ":" & llZQty & "," & _T("  總金額", "") & ":" & FormatFS(llZAmt, gAmtFmt)
            .Paragraph = lsTmp
            frmR.AddFGLine(lsTmp)

            .TextAlign = VSPrinter8Lib.TextAlignSettings.taCenterBottom
            .Columns = 1
            .EndDoc()
        End With
        Cursor = Cursors.Default
        ' The cursor is reset before the modal preview opens, so it does not stay busy while the
        ' user reads the report.
        frmR.ShowDialog()

ErrExit:
        On Error Resume Next
        Cursor = Cursors.Default

        Exit Sub
ErrHand:
        ErrorProc("cmdFreeItemSum_Click")
        Resume ErrExit
        Resume Next
    End Sub

    Private Sub lblTitle_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles lblTitle.Click
        On Error GoTo ErrHand

        Dim lsFile As String = "D:\AP7\test.txt"
        Dim lsError As String = "" : Dim lsTmp As String = ""
        Dim lrFile As System.IO.StreamReader
        Dim lrOutFile As System.IO.StreamWriter

        ' When the file is absent, only a message is shown and nothing is written.
        If Not FileExists(lsFile) Then
            lsError = "No File !"
            frmMsg.ShowMsg(lsError, "", False)
        Else
            lrFile = New System.IO.StreamReader(lsFile, System.Text.Encoding.Default)
            ' The True argument opens the output in append mode, so repeated clicks add to earlier
            ' output. The relative name resolves against the current directory.
            lrOutFile = New System.IO.StreamWriter("out.txt", True, System.Text.Encoding.Default)

            While Not lrFile.EndOfStream
                lsTmp = lrFile.ReadLine
                ' The timestamp is joined straight onto the line text, with no separator.
                lrOutFile.WriteLine(FormatFS(Date.Now, "yyyy-MM-dd hh:mm:ss") & lsTmp)
            End While
        End If

ErrExit:
        ' Resume Next lets both Close calls run even when one or both streams were never opened.
        On Error Resume Next
        lrFile.Close()
        lrOutFile.Close()
        Exit Sub
ErrHand:
        ErrorProc("lblTitle_Click")
        Resume ErrExit
        Resume Next
    End Sub

    '點單人員招待統計表
    Private Sub cmdFreeRptUserID_Click(ByVal Sender As System.Object, ByVal e As System.EventArgs) Handles cmdFreeRptUserID.Click
        On Error GoTo ErrHand

        Dim lsPrinter
        Dim frmR As New frmVSPBlank
        Dim aRS As FitsRS

        lsPrinter = GetSetting("AP7", "KP", "CPrinter", "")
        If Not frmR.IsPrinterInstalled(lsPrinter) Then
        Else
            frmR.vsp.Device = lsPrinter
        End If

        frmR.ResetPage(10, "")

        Dim lsDateB As Object = txtDateB.Text
        Dim lsDateE As Object = txtDateE.Text

        Dim lsW, lsTmp, lsTmp2

        Dim llfAmt As Object
        Dim lsUserID As Object
        Dim lsTypeID As Object
        Dim lsUserID1 As Object


        '報表顯示
        frmR.fvHeader = _T("點單人員招待統計表", "")

        With frmR.vsp
            .MarginLeft = 300
            .MarginRight = 300
            .PhysicalPage = False
            .StartDoc()
            If .PageWidth > 5000 Then .Columns = 2
            .FontSize = 12
            .FontBold = True
            .TextAlign = VSPrinter8Lib.TextAlignSettings.taCenterBottom
            .Paragraph = _T("點單人員招待統計表", "")
            .CurrentY = .CurrentY + 150
            frmR.AddFGLine(_T("點單人員招待統計表", ""))
            .FontSize = 9
            .FontBold = False
            .TextAlign = VSPrinter8Lib.TextAlignSettings.taLeftBottom
            .Paragraph = _T("統計期間", "") & ": " & lsDateB _
                & _T(" 至 ", "") & lsDateE
            .CurrentY = .CurrentY + 150
            frmR.AddFGLine(_T("統計期間", "") & ": " & lsDateB _
                & _T(" 至 ", "") & lsDateE)
            .LineSpacing = 120
            .SpaceBefore = 50
            .TableSep = "#;"
            .FontBold = False
            .FontSize = 10

            ' The three columns are ordering user, category taken from Remark, and complimentary
            ' amount.
            lsW = "<1100#<1500#>950;"

            lsTmp2 = _T("點單人員#類別#招待金額;", "")
            .AddTable(lsW, "", lsTmp2, "", System.Drawing.Color.Yellow, True)
            frmR.AddFGLine(lsTmp2)


            ' Ordering by user keeps each user's rows together, which the subtotal logic below
            ' depends on.
            vSQL = "select  OrderUserID, Remark , sum(Qty) as SumQty , sum(qty * price) as SumAmt from orderi "
            vSQL = vSQL & " where OrderDate >= " & goFC.QuotDate(lsDateB)
            vSQL = vSQL & " AND OrderDate <= " & goFC.QuotDate(lsDateE)

            vSQL = vSQL & " And ( Price > 0 And Amt = 0 ) "

            vSQL = vSQL & " And Qty <> 0 "

            vSQL = vSQL & " Group by OrderUserID, Remark"
            vSQL = vSQL & " Order by OrderUserID, Remark"
            aRS = goFC.Execute(vSQL, 0)

            Dim llZAmt As Object
            Dim llZAll As Object

            ' "_XX_" marks that no user has been seen yet. A real user ID with that value would be
            ' merged into the first group's break logic.
            lsUserID1 = "_XX_"
            While Not aRS.EOF
                lsUserID = CStr(aRS("OrderUserID") & "")
                lsTypeID = CStr(aRS("Remark") & "")
                llfAmt = ValFS(CStr(aRS("SumAmt") & ""))

                ' This is a control break. When the user changes, the previous user's subtotal row
                ' is printed and llZAmt is reset. For rows (A,x,100), (A,y,50), (B,x,30), the
                ' output is 100, 50, subtotal 150, then 30, subtotal 30, and a grand total of 180.
                If lsUserID <> lsUserID1 Then
                    If lsUserID1 <> "_XX_" Then
                        lsTmp = "" & _T("#合計#", "")
                        lsTmp = lsTmp & FormatFS(llZAmt, gAmtFmt) & ";"

                        .AddTable(lsW, lsTmp2, lsTmp, System.Drawing.Color.Yellow, "", True)
                        frmR.AddFGLine(lsTmp)
                        lsUserID1 = lsUserID
                    Else
                        lsUserID1 = lsUserID
                    End If
                    llZAmt = 0
                    lsTmp = lsUserID & "#"
                Else
                    ' The user ID is repeated on every detail row, not only the first row of each
                    ' group.
                    lsTmp = lsUserID & "#"
                End If
                llZAmt = llZAmt + llfAmt
                ' llZAll is never initialised, so late-bound addition starts from Nothing, which
                ' counts as zero.
                llZAll = llZAll + llfAmt

                lsTmp = lsTmp & lsTypeID & "#"
                lsTmp = lsTmp & FormatFS(llfAmt, gAmtFmt) & ";"

                .AddTable(lsW, lsTmp2, lsTmp, System.Drawing.Color.Yellow, "", True)
                frmR.AddFGLine(lsTmp)

                aRS.MoveNext()
            End While

            ' The last user's subtotal is printed only if at least one row was read.
            If lsUserID1 <> "_XX_" Then
                lsTmp = "" & _T("#合計#", "")
                lsTmp = lsTmp & FormatFS(llZAmt, gAmtFmt) & ";"
                .AddTable(lsW, lsTmp2, lsTmp, System.Drawing.Color.Yellow, "", True)
                frmR.AddFGLine(lsTmp)
            End If

            lsTmp = _T("合計", "") & ":" + "#"
            lsTmp = lsTmp & "" & "#"
            ' The grand total is converted through CStr and ValFS into a number before gAmtFmt is
            ' applied.
            lsTmp = lsTmp & FormatFS(ValFS(CStr(llZAll)), gAmtFmt) & ";"

            .AddTable(lsW, lsTmp2, lsTmp, System.Drawing.Color.Yellow, "", True)

            .CurrentY = .CurrentY + 200

            frmR.AddFGLine(lsTmp)


            .EndDoc()

        End With

        ' The report has already been finished with EndDoc, so the preview opens modally on a
        ' complete document.
        frmR.ShowDialog()

ErrExit:
        On Error Resume Next
        Exit Sub
ErrHand:
        ErrorProc("cmdFreeRptUserID_Click")
        Resume ErrExit
        Resume Next
    End Sub


End Class
