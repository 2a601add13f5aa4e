' Builds a per-item daily sales quantity report for a date range of at most 31 days and previews
' it for printing, and maintains a list of menu item names in the fgMenuItem grid. The report
' handler fills the fglist grid in a fixed order: first the item rows grouped by TypeNo, with a
' subtotal row after each group; then each item's daily figures from orderi; then the group
' totals, summed by walking the grid upward. The list handlers edit only column 1 of fgMenuItem.
' Clearing saves the grid to a CSV file, selecting writes the names to a text file, and deleting
' changes only the grid. Errors in each handler go to ErrorProc, then to its ExitHandler label.
Partial Public Class fmAP309
    Inherits System.Windows.Forms.Form

    Private Sub cmdPrintByItemName3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdPrintByItemName3.Click

        On Error GoTo ErrHandler

        Dim vHeader, vWidth
        Dim vReportStatus As String = ""

        Dim vtitle

        Dim rs As FitsRS
        Dim rsMENUTYPE As FitsRS

        Dim i As Integer, j As Integer

        Dim vNo

        Dim vCurrDate As Object
        Dim vItemName As Object
        Dim vTypeNo As Object
        Dim vCurrDate1 As Object

        lblMsg.Text = ""

        ' CVDate raises an error on text that is not a date, so bad input goes straight to
        ' ErrHandler.
        Dim vDateB As Object = CVDate(txtDateB.Text)
        Dim vDateE As Object = CVDate(txtDateE.Text)

        Dim vLastDay As Integer
        Dim vTotColIdx As Integer
        Dim vPriceColIdx As Integer
        Dim vAmtColIdx As Integer
        Dim vPrice
        Dim vTotPrice
        Dim vTypeRow
        Dim vTotQty
        Dim vAmt
        Dim vQty


        If vDateE < vDateB Then
            vReportStatus = _T("結束日期比開始日期大, 請檢查")
            DisplblMsg(lblMsg, vReportStatus)
            GoTo ExitHandler
        End If


        '盤點起、迄日及期末盤點日
        vLastDay = DateDiff("d", vDateB, vDateE)
        ' The day count is inclusive: the 1st to the 31st gives DateDiff 30, plus 1 is 31 and
        ' passes, while one day more is rejected.
        vLastDay = vLastDay + 1
        If vLastDay > 31 Then
            vReportStatus = _T("查詢的天數不得大於31天")
            DisplblMsg(lblMsg, vReportStatus)
            GoTo ExitHandler
        End If

        vReportStatus = _T("統計天數") & ":" & vLastDay
        lblMsg.Text = vReportStatus

        ' Column layout: 0 holds the item name, 1 to vLastDay hold the days, then quantity, unit
        ' price and amount; 10 days gives 14 columns with those three at 11, 12 and 13. Setting
        ' Rows to 1 drops earlier data rows and keeps the header.
        fglist.Cols = vLastDay + 4
        fglist.Rows = 1
        fglist(0, 0) = _T("項目名稱")

        vCurrDate = vDateB
        j = 1
        Do While vCurrDate <= vDateE
            fglist.Item(0, j) = DateAndTime.Day(vCurrDate)
            ' The real date is stored in ColData because the header shows only the day number, and
            ' the per-day query later reads the date from here.
            fglist.ColData(j) = vCurrDate
            j += 1

            vCurrDate = DateAdd(DateInterval.Day, 1, vCurrDate)

        Loop

        vTotColIdx = vLastDay + 1
        vPriceColIdx = vLastDay + 2
        vAmtColIdx = vLastDay + 3
        fglist(0, vTotColIdx) = _T("數量")
        fglist(0, vPriceColIdx) = _T("單價")
        fglist(0, vAmtColIdx) = _T("總價")

        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor

        ' The ORDER BY TypeNo is required: the loop below finds group boundaries only by a change
        ' in TypeNo.
        vSQL = " SELECT  TypeNo, ItemNo, ItemName, "
        vSQL = vSQL & " Price1 , Price2, Price3"
        vSQL = vSQL & " From MENUITEM"
        vSQL = vSQL & " WHERE KPType <> 'NI' "
        vSQL = vSQL & "   AND Price1 >= 0 "
        vSQL = vSQL & "   AND ItemType <> 'A1' "
        vSQL = vSQL & "   AND ItemType <> 'T1' "
        vSQL = vSQL & "   AND TypeNo < 1000 "
        vSQL = vSQL & " ORDER BY TypeNo , ItemNo"


        rs = goFC.Execute(vSQL)


        ' -1 means no group has been seen yet, so the first record takes its TypeNo as the current
        ' group.
        vNo = -1
        Do While Not rs.EOF

            vTypeNo = ValFS(rs("TypeNo") & "")
            If vNo = -1 Then vNo = vTypeNo
            ' When the type changes, the previous group's subtotal row is added before this
            ' record's item row, so each subtotal row sits directly below its items.
            If vNo <> vTypeNo Then

                vSQL = "Select TypeName from MenuType "
                vSQL = vSQL & " Where TypeNo = " & vNo

                rsMENUTYPE = goFC.Execute(vSQL)

                ' If no MenuType row matches, the label falls back to the type word plus the
                ' number.
                If rsMENUTYPE.EOF Then
                    vtitle = _T("類別") & vNo
                Else
                    vtitle = rsMENUTYPE("TypeName") & ""
                End If

                vtitle = vtitle & _T(" 小計")
                fglist.AddItem(vtitle)

                ' The "TYPE" mark in RowData is how the data pass skips subtotal rows and the
                ' totals pass recognises them.
                fglist.RowData(fglist.Rows - 1) = "TYPE"
                vNo = vTypeNo


            End If

            vItemName = rs("ItemName") & ""
            vPrice = ValFS(rs("Price1") & "")
            fglist.AddItem(vItemName)    'titlename

            rs.MoveNext()
        Loop

        '最後一筆小計 2007/12/15 Begin
        vSQL = "Select TypeName from MenuType "
        vSQL = vSQL & " Where TypeNo = " & vNo

        rsMENUTYPE = goFC.Execute(vSQL)

        If rsMENUTYPE.EOF Then
            vtitle = _T("類別") & vNo
        Else
            vtitle = rsMENUTYPE("TypeName") & ""
        End If

        vtitle = vtitle & _T(" 小計")
        fglist.AddItem(vtitle)

        fglist.RowData(fglist.Rows - 1) = "TYPE"
        '最後一筆小計 2007/12/15 End

        For i = 1 To fglist.Rows - 1    '品項
            ' The running amount is reset for each row; DoEvents lets the status label repaint
            ' during the long run of queries.
            vTotPrice = 0

            vItemName = fglist(i, 0)
            vReportStatus = _T("計算品項") & ":" & vItemName
            lblMsg.Text = vReportStatus
            DoEvents()

            vPrice = 0
            If fglist.RowData(i) = "TYPE" Then Continue For

            vSQL = ""
            vSQL = vSQL & " Select price1 from menuitem "
            vSQL = vSQL & " where itemname  = " & QuotStr(vItemName)
            rs = goFC.Execute(vSQL)
            ' The price is looked up by item name, not ItemNo, and taken from the first row the
            ' query returns.
            vPrice = rs("Price1") & ""


            vSQL = ""
            vSQL = vSQL & "Select sum(qty) as qty from orderi "
            vSQL = vSQL & " where orderdate >= " & goFC.QuotDate(vDateB)
            vSQL = vSQL & " and orderdate <= " & goFC.QuotDate(vDateE)

            vSQL = vSQL & " and itemname  = " & QuotStr(vItemName)
            rs = goFC.Execute(vSQL)
            ' The quantity column comes from this single range query, not from adding up the daily
            ' cells.
            vTotQty = rs("Qty") & ""

            ' Cols - 4 equals vLastDay, so j covers the day columns only.
            For j = 1 To fglist.Cols - 4   '期間
                vCurrDate1 = fglist.ColData(j)

                vSQL = ""
                vSQL = vSQL & "Select sum(amt) as sumAmt  , sum(qty) as sumQty from orderi "
                vSQL = vSQL & " where orderdate = " & goFC.QuotDate(vCurrDate1)

                vSQL = vSQL & " and itemname  = " & QuotStr(vItemName)
                rs = goFC.Execute(vSQL)
                vAmt = ValFS(rs("SumAmt") & "")
                vQty = ValFS(rs("SumQty") & "")

                ' The daily amounts add up into the amount column, while only the daily quantity
                ' is shown in the day cell.
                vTotPrice = vAmt + vTotPrice '小計
                fglist(i, j) = vQty
            Next

            ' Counting from the right, the last column is amount, the one before it is price, and
            ' the one before that is quantity.
            fglist(i, fglist.Cols - 1) = vTotPrice
            fglist(i, fglist.Cols - 2) = vPrice


            fglist(i, fglist.Cols - 3) = FormatFS(vTotQty, gAmtFmt) '數量

        Next


        '小計
        vTypeRow = -1
        ' Walking upward meets each subtotal row before its own items, so every item row adds into
        ' the nearest subtotal row below it.
        For i = fglist.Rows - 1 To 1 Step -1

            If fglist.RowData(i) = "TYPE" Then
                vTypeRow = i
            Else
                If vTypeRow <> -1 Then
                    ' Only quantity (Cols-3) and amount (Cols-1) are totalled; the price column
                    ' and the day columns stay empty on subtotal rows.
                    For j = fglist.Cols - 3 To fglist.Cols - 1
                        If j <> fglist.Cols - 2 Then
                            '數量合計
                            fglist(vTypeRow, j) = ValFS(fglist(vTypeRow, j)) + ValFS(fglist(i, j))
                        End If
                    Next
                End If
            End If
        Next

        '加入表頭
        Dim frm As New frmPrint
        With frm
            .ResetPage(fglist.Cols)
            .fvHeader = _T("月單品日統計(全)")
            .fvProgID = App.EXEName

            .vsp.TableSep = "#;"
            .vsp.Font = New System.Drawing.Font("Tahoma", 7.5)

            ' Builds the table format: each column's width followed by an alignment mark, with "#"
            ' between columns and ";" after the amount column, which is last.
            For i = 0 To fglist.Cols - 1
                Select Case i
                    Case 0
                        vWidth = "2000<#"
                    Case vPriceColIdx
                        vWidth = vWidth & "600>#"
                    Case vTotColIdx
                        vWidth = vWidth & "600>#"
                    Case vAmtColIdx
                        vWidth = vWidth & "1050>;"
                    Case Else
                        vWidth = vWidth & "400>#"
                End Select
            Next

            With .vsp

                .Orientation = VSPrinter8Lib.OrientationSettings.orPortrait
                ' More than 19 columns, which means more than 15 days, switches the page to
                ' landscape.
                If fglist.Cols > 19 Then .Orientation = VSPrinter8Lib.OrientationSettings.orLandscape
                .TextAlign = VSPrinter8Lib.TextAlignSettings.taRightBottom

                .StartDoc()
                .FontName = "Tahoma"
                vtitle = _T("統計期間") & "#" & txtDateB.Text & "#" & txtDateE.Text & ";"
                frm.AddFGLine(vtitle)

                For j = 0 To fglist.Cols - 1
                    vHeader = vHeader & fglist(0, j)
                    If j <> fglist.Cols - 1 Then
                        vHeader = vHeader & "#"
                    Else
                        vHeader = vHeader & ";"
                    End If
                Next
                ' The header row and each data row are joined with "#" and ended with ";", the
                ' same separators set in TableSep.
                .AddTable(vWidth, vHeader, "", Color.Yellow, "", False)
                frm.AddFGLine(vHeader)

                For i = 1 To fglist.Rows - 1
                    vtitle = ""
                    For j = 0 To fglist.Cols - 1
                        vtitle = vtitle & fglist(i, j)
                        If j <> fglist.Cols - 1 Then
                            vtitle = vtitle & "#"
                        Else
                            vtitle = vtitle & ";"
                        End If
                    Next
                    .AddTable(vWidth, vHeader, vtitle, Color.Yellow, "", True)
                    frm.AddFGLine(vtitle)
                Next

                .EndDoc()
            End With


            Me.Cursor = System.Windows.Forms.Cursors.Default
            ' The cursor is restored before the preview opens, because ShowDialog blocks until the
            ' user closes it.
            .ShowDialog()
        End With
        Exit Sub

' Both the validation exits and the error path end here, so the wait cursor is always reset.
ExitHandler:
        On Error Resume Next
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Exit Sub
ErrHandler:
        ErrorProc("cmdPrintByItemName3_Click")
        GoTo ExitHandler
        Resume Next
    End Sub

    ''' <summary>
    ''' Empties the name in every data row without removing any row, then saves the whole grid as
    ''' comma-separated text in the application folder.
    ''' </summary>
    Private Sub cmdClearFgMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles cmdClearFgMenuItem.Click
        On Error GoTo ErrHandler
        Dim vRow As Integer
        For vRow = 1 To fgMenuItem.Rows - 1
            fgMenuItem(vRow, 1) = ""

        Next

        fgMenuItem.SaveGrid(App.Path & "\fgMenuItem.CSV", C1.Win.C1FlexGrid.FileFormatEnum.TextComma)

ExitHandler:
        On Error Resume Next
        Exit Sub
ErrHandler:
        ErrorProc("cmdClearFgMenuItem_Click")
        GoTo ExitHandler
        Resume Next
    End Sub

    ''' <summary>
    ''' Removes the current row's name by moving every name below it up one row and emptying the
    ''' last row. The row count stays the same, nothing is saved, and it does nothing when no data
    ''' row is current or the cell is empty.
    ''' </summary>
    Private Sub cmdDeleteFgMenuItem_Click(sender As System.Object, e As System.EventArgs) Handles cmdDeleteFgMenuItem.Click
        On Error GoTo ErrHandler
        Dim vRow As Integer = fgMenuItem.Row
        If vRow < 1 Or vRow >= fgMenuItem.Rows Then Exit Sub
        If Trim(fgMenuItem(vRow, 1)) = "" Then Exit Sub
        fgMenuItem(vRow, 1) = ""
        Do While vRow < fgMenuItem.Rows - 1
            fgMenuItem(vRow, 1) = fgMenuItem(vRow + 1, 1)
            vRow = vRow + 1
        Loop

        fgMenuItem(fgMenuItem.Rows - 1, 1) = ""

ExitHandler:
        On Error Resume Next
        Exit Sub
ErrHandler:
        ErrorProc("cmdDeleteFgMenuItem_Click")
        GoTo ExitHandler
        Resume Next
    End Sub

    ''' <summary>
    ''' Adds the rows selected in fmMenuDisp.fgList, taking the name from column 2, starting at the
    ''' first empty slot in fgMenuItem.
    ''' </summary>
    Private Sub cmdSelectItem_Click(sender As System.Object, e As System.EventArgs) Handles cmdSelectItem.Click
        On Error GoTo ErrHandler
        Dim vItem As String = ""
        Dim i, j As Integer
        If fmMenuDisp.SelectItem() = False Then Exit Sub
        ' If no slot is empty, i ends at Rows, so the names that follow are appended as new rows
        ' that carry their number in column 0.
        For i = 1 To fgMenuItem.Rows - 1
            If fgMenuItem(i, 1) = "" Then Exit For
        Next
        If i < 1 Then i = 1

        With fmMenuDisp.fgList
            For j = 1 To .Rows - 1
                If fmMenuDisp.fgList.IsSelected(j) = True Then
                    If i >= fgMenuItem.Rows Then
                        fgMenuItem.AddItem(CStr(i) & vbTab & fmMenuDisp.fgList(j, 2))
                    Else
                        fgMenuItem(i, 1) = fmMenuDisp.fgList(j, 2)
                    End If
                    i = i + 1
                End If
            Next
        End With
        ' False overwrites the file each time, written in the system default encoding. Names are
        ' written in order up to the first empty cell.
        Dim sw As New System.IO.StreamWriter(App.Path & "\AP309FGMenuItem.txt", False, System.Text.Encoding.Default)
        For i = 1 To fgMenuItem.Rows - 1
            vItem = fgMenuItem(i, 1)

            If vItem = "" Then
                Exit For
            Else
                sw.WriteLine(vItem)
            End If

        Next

        sw.Close()

ExitHandler:
        On Error Resume Next
        Exit Sub
ErrHandler:
        ErrorProc("cmdSelectItem_Click")
        GoTo ExitHandler
        Resume Next
    End Sub
End Class
