' Sets up a query form whose date range, lookup grids and message list are filled when it is
' built, plus handlers that show log files, pick dates and step the range back a month. The
' constructor sets the version text and then calls initForm, which reads the type, time-slot and
' negative-price item tables into grids and loads a text file of item names. writeFG appends
' timestamped rows to fglist and mirrors them to the log. Each handler uses the same On Error
' pattern: bmBase.ErrorProc reports the routine's name, then control jumps to the exit label.
Imports C1.Win.C1FlexGrid
Imports ADODB
Imports System.IO
Imports System.Text
Partial Public Class fmAP309
    Inherits System.Windows.Forms.Form

    Private Sub initForm()
        On Error GoTo initForm_Err
        ' The sizer is disabled and the wait cursor shown while grids load; both are restored just
        ' before the exit label. DoEvents lets the cursor change paint before the queries run.
        C1SizerLight1.Enabled = False
        Cursor = Cursors.WaitCursor
        DoEvents()

        Dim sFilename As String
        Dim sTypeData As String

        Dim mTip As New ToolTip
        ' The tooltip on the program ID label shows App.UpdateDate, and the version is written to
        ' the log as soon as the form starts.
        mTip.SetToolTip(lblProgID, App.UpdateDate)
        '偵錯模式 設為 False=關閉
        bmBase.initCaption(Me, False)
        lblDate.Text = Format(Date.Now, gCalendar)
        lblMode.Text = gUserID
        lblMsg.Text = msVER_ID
        WriteLog(lblProgID.Text & ": " & msVER_ID)
        Me.Text = ""
        Timer1.Interval = 1000
        ' The timer stays off here, so lblMode keeps the user ID until something else enables
        ' Timer1.
        Timer1.Enabled = False

        '=================================================
        ' 置入日期
        '-------------------------------------------------
        Dim sDate As DateTime
        Dim sDate2 As DateTime

        ' The default range is the current month. The start is day 1, and the end is day 1 plus
        ' one month minus one day, so in a 30-day month the end is the 30th, and in a 31-day month
        ' the 31st.
        sDate = DateSerial(Year(Now), Month(Now), 1)
        txtDateB.Text = bmBase.FormatFS(sDate, gCalendar)
        sDate2 = DateAdd(DateInterval.Month, 1, sDate)
        sDate2 = DateAdd(DateInterval.Day, -1, sDate2)
        txtDateE.Text = bmBase.FormatFS(sDate2, gCalendar)

        ' Pages 1, 5 and 7 are hidden and page 6 is shown, by index, so reordering the tab pages
        ' in the designer changes which ones appear.
        TabPage.TabPages(1).TabVisible = False
        TabPage.TabPages(5).TabVisible = False
        TabPage.TabPages(6).TabVisible = True
        TabPage.TabPages(7).TabVisible = False
        '===========================================================
        ' 類別
        '-----------------------------------------------------------
        sTypeData = bmBase._T("序號|^編號|<類別|   |   |   |<備註", "")
        FGSetHeader(fgType, sTypeData)

        fgType.Rows = 1
        With fgType
            ' Column 0 holds RNo, the first field of the query below; it is loaded but hidden.
            .ColHidden(0) = True
            .SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionListBox
        End With
        '
        ' 置入資料
        ' -----------------------------------------------------------------
        vSQL = "SELECT RNo, TypeNo, TypeName, Price1Cap,"
        vSQL = vSQL & "  Price2Cap , Price3Cap, Remark"
        vSQL = vSQL & " From MENUTYPE"
        vSQL = vSQL & "   ORDER BY TypeNo"
        FGLoad(fgType, vSQL)
        fgType.AutoSize(0, fgType.Cols - 1)
        fgType.ColWidth(1) = 50
        fgType.ColWidth(2) = 150
        fgType.ColWidth(3) = 40
        fgType.ColWidth(4) = 40
        fgType.ColWidth(5) = 40
        ' This AutoSize runs after the fixed widths of columns 3 to 5 are set, so those columns
        ' end up fitted to their content.
        fgType.AutoSize(3, 5)
        fgType.ExtendLastCol = True
        '===========================================================
        ' 手工單 下盤
        '-----------------------------------------------------------
        FGSetHeader(fglist, bmBase._T("|品項名稱|數量|金額", ""))
        fglist.Rows = 1
        fglist.Cols = 9
        fglist.ColWidth(0) = 100
        fglist.Cell(C1.Win.C1FlexGrid.Classic.CellPropertySettings.flexcpAlignment, 0, 1) = VSPrinter8Lib.TextAlignSettings.taJustBottom
        fglist.SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionListBox
        '-----------------------------------------------------------
        lblDate.Text = gOPDate
        FGSetHeader(fgMenuItem, bmBase._T("No|品項名稱", ""))
        fgMenuItem.Rows = 1
        fgMenuItem.ColWidth(0) = 50

        '=======  固定時段名稱Tab6=====================
        FGSetHeader(fg6, bmBase._T("時段名稱|開始時間|結束時間|備 註", ""))
        vSQL = "SELECT "
        vSQL = vSQL & " RptTimeName, TimeB, TimeE"
        vSQL = vSQL & " , Remark "
        vSQL = vSQL & " From RPTTIMESET"
        vSQL = vSQL & " ORDER BY ListNo"
        FGLoad(fg6, vSQL)
        fg6.AutoSize(0, fg6.Cols - 1)
        '=======  品種設定 選項料狀況Tab8=====================
        FGSetHeader(fgSItem, bmBase._T("編號|類別名稱|>項號|項目名稱|折價額|備註說明", ""))
        fgSItem.Rows = 1
        fgSItem.ColWidth(0) = 90
        fgSItem.ColWidth(1) = 150
        fgSItem.ColWidth(2) = 100
        fgSItem.ColWidth(3) = 200
        fgSItem.ColWidth(4) = 100
        fgSItem.ColWidth(5) = 150
        fgSItem.ExtendLastCol = True
        fgSItem.SelectionMode = C1.Win.C1FlexGrid.Classic.SelModeSettings.flexSelectionListBox
        fgSItem.AutoSize(0)
        ' Only items with a negative Price1 are listed. The left join keeps items whose TypeNo has
        ' no MENUTYPE row, and their type name is left blank.
        vSQL = "SELECT i.TypeNo, t.TypeName, i.ItemNo, i.ItemName"
        vSQL = vSQL & "   , i.Price1"
        vSQL = vSQL & "   , i.Remark"
        vSQL = vSQL & " FROM MENUITEM i Left Join MENUTYPE t"
        vSQL = vSQL & "   ON i.TypeNo = t.TypeNo"
        vSQL = vSQL & " Where i.Price1 < 0"
        vSQL = vSQL & " Order By i.TypeNo, i.ItemNo"
        FGLoad(fgSItem, vSQL)

        Dim iNo As Integer
        iNo = 0
        ' Each line of this optional file in the application folder becomes one fgMenuItem row,
        ' prefixed with a running number starting at 1. For example, three lines give rows
        ' numbered 1, 2 and 3. If the file is absent, the grid keeps only its header row.
        sFilename = App.Path & "\AP309FGMenuItem.txt"
        If bmBase.FileExists(sFilename) Then
            ' Encoding.Default reads the file in the system's default code page, so the file must
            ' be saved in that encoding.
            Dim fr As New StreamReader(sFilename, Encoding.Default)
            While Not fr.EndOfStream
                Dim str As String = fr.ReadLine
                iNo = iNo + 1
                fgMenuItem.AddItem(String.Concat(CStr(iNo), vbTab, str))
            End While
            fr.Close() '關閉檔案
        End If
        TabPage.SelectedIndex = 0
        Cursor = Cursors.Default
        DoEvents()
        C1SizerLight1.Enabled = True
initForm_Exit:
        On Error Resume Next
        Exit Sub

initForm_Err:
        Call bmBase.ErrorProc("initForm")
        GoTo initForm_Exit
        Resume Next
    End Sub

    Private Sub lblDate_DoubleClick(sender As Object, e As EventArgs) Handles lblDate.DoubleClick
        On Error GoTo lblDate_DoubleClick_Err
        Dim sMsg As String = ""
        ' Double-clicking the date label opens the log file if it exists; otherwise the missing
        ' path is shown in lblMsg.
        If bmBase.FileExists(gLOGFile) Then
            bmBase.OpenTxtFile(gLOGFile)
        Else
            sMsg = bmBase._T("沒找到檔案:", "") & gLOGFile
            bmBase.DisplblMsg(lblMsg, sMsg, 0)
        End If

lblDate_DoubleClick_Exit:
        On Error Resume Next
        Exit Sub

lblDate_DoubleClick_Err:
        Call bmBase.ErrorProc("lblDate_DoubleClick")
        GoTo lblDate_DoubleClick_Exit
        Resume Next
    End Sub

    Private Sub lblMode_DoubleClick(sender As Object, e As EventArgs) Handles lblMode.DoubleClick
        On Error GoTo lblMode_DoubleClick_Err
        Dim sMsg As String = ""
        ' Works like the date-label handler, but for the error file gERRFile.
        If bmBase.FileExists(gERRFile) Then
            bmBase.OpenTxtFile(gERRFile)
        Else
            sMsg = bmBase._T("沒找到檔案:", "") & gERRFile
            bmBase.DisplblMsg(lblMsg, sMsg, 0)
        End If
lblMode_DoubleClick_Exit:
        On Error Resume Next
        Exit Sub

lblMode_DoubleClick_Err:
        Call bmBase.ErrorProc("lblMode_DoubleClick")
        GoTo lblMode_DoubleClick_Exit
        Resume Next
    End Sub

    Private Sub writeFG(ByVal psType As String, ByVal psMessage As String)
        On Error GoTo writeFG_Err
        ' Passing "-" for both arguments is a reset: it drops all rows but the header and writes
        ' nothing to the log.
        If psType = "-" And psMessage = "-" Then
            fglist.Rows = 1
            Exit Sub
        End If
        Dim sText As String
        ' The row is tab-separated, so the timestamp, type and message fill the first three cells
        ' of the new fglist row.
        sText = Format(Now, "yyyy-MM-dd HH:mm:ss") & vbTab & psType & vbTab & psMessage
        fglist.AddItem(sText)
        WriteLog(psType & ":" & psMessage)

writeFG_Exit:
        On Error Resume Next
        Exit Sub

writeFG_Err:
        Call bmBase.ErrorProc("writeFG")
        GoTo writeFG_Exit
        Resume Next
    End Sub

    Private Sub Timer1_Tick(sender As Object, e As EventArgs) Handles Timer1.Tick
        ' Once the timer is running, lblMode shows the clock every second in place of the user ID.
        lblMode.Text = Format(Now, "HH:mm:ss")
    End Sub

    Public Sub New()
        ' msVER_ID must be set before initForm, which shows it in lblMsg and writes it to the log.
        ' InitializeComponent must come first so the controls exist.
        msVER_ID = "U.220929"
        ' This call is required by the designer.
        InitializeComponent()
        initForm()

    End Sub

    Private Sub txtDateB_DoubleClick(sender As Object, e As EventArgs) Handles txtDateB.DoubleClick
        On Error GoTo txtDateB_DoubleClick_Err
        Dim bret As Boolean
        ' If the picker returns False, the start date is left unchanged.
        bret = frmDate.PickDate("", "")
        If bret = False Then
            Exit Sub
        End If
        txtDateB.Text = frmDate.DatePicked

txtDateB_DoubleClick_Exit:
        On Error Resume Next
        Exit Sub

txtDateB_DoubleClick_Err:
        Call bmBase.ErrorProc("txtDateB_DoubleClick")
        GoTo txtDateB_DoubleClick_Exit
        Resume Next
    End Sub

    Private Sub txtDateE_DoubleClick(sender As Object, e As EventArgs) Handles txtDateE.DoubleClick
        On Error GoTo txtDateE_DoubleClick_Err
        Dim bret As Boolean
        ' Works like txtDateB_DoubleClick, but sets the end date.
        bret = frmDate.PickDate("", "")
        If bret = False Then
            Exit Sub
        End If
        txtDateE.Text = frmDate.DatePicked

txtDateE_DoubleClick_Exit:
        On Error Resume Next
        Exit Sub

txtDateE_DoubleClick_Err:
        Call bmBase.ErrorProc("txtDateE_DoubleClick")
        GoTo txtDateE_DoubleClick_Exit
        Resume Next
    End Sub

    Private Sub cmdLeft_Click(sender As Object, e As EventArgs) Handles cmdLeft.Click
        On Error GoTo cmdLeft_Click_Err
        Dim sDate As Date
        Dim sDateRoc As String
        ' 日期前段數字
        sDateRoc = bmBase.LeftFS(txtDateB.Text, 8) & "01"
        ' One month is subtracted, and the end is then that month's last day. For example, going
        ' back into a 30-day month gives day 1 to day 30.
        sDate = DateAdd("m", -1, sDateRoc)
        txtDateB.Text = bmBase.FormatFS(sDate, gCalendar)
        sDate = DateAdd("m", 1, sDate)
        sDate = DateAdd("d", -1, sDate)
        txtDateE.Text = bmBase.FormatFS(sDate, gCalendar)

cmdLeft_Click_Exit:
        On Error Resume Next
        Exit Sub

cmdLeft_Click_Err:
        Call bmBase.ErrorProc("cmdLeft_Click")
        GoTo cmdLeft_Click_Exit
        Resume Next
    End Sub


End Class
