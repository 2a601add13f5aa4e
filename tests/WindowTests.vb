Imports System.IO
Imports System.Reflection
Imports System.Text

''' <summary>
''' Covers the window's start-up, its month buttons, and what clicks and double-clicks on its labels
''' and date boxes open.
''' </summary>
Public Class WindowTests
    <Fact>
    Public Sub StartShowsThisMonthAndTheCategories()
        ' Rows are inserted out of order so the grids show their sort: categories by TypeNo and
        ' time slots by number.
        ResetDb("INSERT INTO MENUTYPE (TypeNo, TypeName) VALUES (2, '飲料'), (1, '主餐')",
                "INSERT INTO RPTTIMESET VALUES (2, '晚餐', '17:00', '21:00', ''), (1, '午餐', '11:00', '14:00', '平日')",
                "INSERT INTO MENUITEM (TypeNo, ItemNo, ItemName, Price1) VALUES (2, 5, '折20', -20), (1, 3, '牛排', 300), (9, 1, '折50', -50), (1, 7, '折10', -10)")
        ' fgMenuItem is read from beside the program: under the test host that is the host's folder.
        Dim txt = Path.Combine(OnUI(Function() Application.StartupPath), "AP309FGMenuItem.txt")
        ' The two names become fgMenuItem rows numbered 1 and 2 below the header row.
        File.WriteAllText(txt, "牛排" & vbCrLf & "奶茶" & vbCrLf, Encoding.Default)
        Dim f As fmAP309
        Try
            f = StartWindow()
        Finally
            ' The file is deleted right after start-up, so it is read only while the window loads.
            File.Delete(txt)
        End Try
        Dim first = New Date(Today.Year, Today.Month, 1)
        Assert.Equal(first.ToString("yyyy/MM/dd"), f.txtDateB.Text)
        ' The default period is this month, from the first day to the day before next month's
        ' first, e.g. 2024/02/01 to 2024/02/29.
        Assert.Equal(first.AddMonths(1).AddDays(-1).ToString("yyyy/MM/dd"), f.txtDateE.Text)
        Assert.Equal(gUserID, f.lblMode.Text)
        ' The version tag shown in lblMsg is also appended as the log's last line.
        Assert.Equal("U.220929", f.lblMsg.Text)
        Assert.EndsWith("AP309: U.220929", File.ReadAllLines(gLOGFile).Last())
        Assert.Equal(3, f.fgType.Rows)
        Assert.Equal("主餐", f.fgType(1, 2))
        Assert.Equal("飲料", f.fgType(2, 2))
        Assert.Equal(3, f.fg6.Rows)
        ' fg6 holds name, start, end and remark in columns 0 to 3.
        Assert.Equal("午餐|11:00|14:00|平日", String.Join("|", Enumerable.Range(0, 4).Select(Function(c) f.fg6(1, c))))
        Assert.Equal("晚餐", f.fg6(2, 0))
        ' Only the negative prices, by type then item; type 9 has no MENUTYPE row.
        Assert.Equal(4, f.fgSItem.Rows)
        ' The columns are TypeNo, type name, ItemNo, item name and price. Item 7 of type 1 sorts
        ' ahead of types 2 and 9.
        Assert.Equal("1|主餐|7|折10|-10", String.Join("|", Enumerable.Range(0, 5).Select(Function(c) f.fgSItem(1, c))))
        Assert.Equal("折20", f.fgSItem(2, 3))
        Assert.Equal("折50", f.fgSItem(3, 3))
        ' Type 9 has no MENUTYPE row, so its name cell is empty.
        Assert.Equal("", CStr(f.fgSItem(3, 1)))
        Assert.Equal(3, f.fgMenuItem.Rows)
        Assert.Equal("1|牛排", f.fgMenuItem(1, 0) & "|" & f.fgMenuItem(1, 1))
        Assert.Equal("2|奶茶", f.fgMenuItem(2, 0) & "|" & f.fgMenuItem(2, 1))
        OnUI(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub MonthButtonsGiveWholeMonths()
        ResetDb()
        Dim f = StartWindow("2024/03/15", "2024/03/20")
        Click(f.cmdLeft)
        ' From 03-15 the button gives the whole of February, ending on the 29th of the leap year.
        Assert.Equal("2024/02/01-2024/02/29", f.txtDateB.Text & "-" & f.txtDateE.Text)
        Click(f.cmdLeft)
        Assert.Equal("2024/01/01-2024/01/31", f.txtDateB.Text & "-" & f.txtDateE.Text)
        Click(f.cmdRight)
        Click(f.cmdRight)
        Assert.Equal("2024/03/01-2024/03/31", f.txtDateB.Text & "-" & f.txtDateE.Text)
        ' Only the begin date moves to December while the end stays at 2024/03/31. The next month
        ' follows from the begin date, giving January 2024.
        OnUI(Sub() f.txtDateB.Text = "2023/12/31")
        Click(f.cmdRight)
        Assert.Equal("2024/01/01-2024/01/31", f.txtDateB.Text & "-" & f.txtDateE.Text)
        OnUI(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub DoubleClickOnADatePicksFromTheCalendar()
        ResetDb()
        Dim f = StartWindow("2024/03/01", "2024/03/31")
        Dim pick = Function(w As Form)
                       ' Answers only the frmDate calendar, picking 2024-02-29 and closing with
                       ' OK.
                       Dim d = TryCast(w, frmDate)
                       If d Is Nothing Then Return False
                       d.calDate.SetDate(New Date(2024, 2, 29))
                       d.DialogResult = DialogResult.OK
                       Return True
                   End Function
        Dim shown = Raise(f.txtDateB, "OnDoubleClick", pick)
        Assert.IsType(Of frmDate)(Assert.Single(shown).Form)
        Assert.Equal("2024/02/29", f.txtDateB.Text)
        ' The harness closes the calendar unpicked, as its close box does: a cancel.
        Assert.IsType(Of frmDate)(Assert.Single(Raise(f.txtDateE, "OnDoubleClick")).Form)
        Assert.Equal("2024/03/31", f.txtDateE.Text)
        ' With the handler given, the end box takes the picked date as well.
        Raise(f.txtDateE, "OnDoubleClick", pick)
        Assert.Equal("2024/02/29", f.txtDateE.Text)
        OnUI(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub DoubleClickOnDateOrModeShowsTheLogOrErrorFile()
        ResetDb()
        Dim f = StartWindow()
        ' The log opened in frmMsg holds the line that start-up wrote.
        Dim shown = Raise(f.lblDate, "OnDoubleClick")
        Assert.Contains("AP309: U.220929", Assert.IsType(Of frmMsg)(Assert.Single(shown).Form).txtMsg.Text)
        Dim logFile = gLOGFile, errFile = gERRFile
        Try
            ' Both globals point at missing files here, and the Finally restores the real paths so
            ' later tests still log.
            gLOGFile = Path.Combine(Here, "no-such.log")
            gERRFile = Path.Combine(Here, "no-such.err")
            ' A missing file opens no window and puts its path in lblMsg. lblDate opens the log
            ' and lblMode the error file.
            Assert.Empty(Raise(f.lblDate, "OnDoubleClick"))
            Assert.Equal("沒找到檔案:" & gLOGFile, f.lblMsg.Text)
            Assert.Empty(Raise(f.lblMode, "OnDoubleClick"))
            Assert.Equal("沒找到檔案:" & gERRFile, f.lblMsg.Text)
        Finally
            gLOGFile = logFile
            gERRFile = errFile
        End Try
        OnUI(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub ClickOnTitleWithoutTheTestFileSaysNoFile()
        ResetDb()
        Dim f = StartWindow()
        Dim shown = Raise(f.lblTitle, "OnClick")
        ' Without the test file, the click shows a single window of one row.
        Assert.Equal("No File !", Assert.Single(Assert.Single(shown).Rows))
        OnUI(Sub() f.Close())
    End Sub

    ''' <summary>Raises a control's event as the user's mouse does, recording the windows it opens.</summary>
    Private Shared Function Raise(ByVal c As Control, ByVal onEvent As String, Optional ByVal onShown As Func(Of Form, Boolean) = Nothing) As List(Of Shown)
        ' Control's OnClick and OnDoubleClick are protected, so reflection with NonPublic and
        ' Instance is needed to reach them. Calling one raises the event to the control's
        ' handlers.
        Dim m = GetType(Control).GetMethod(onEvent, BindingFlags.NonPublic Or BindingFlags.Instance)
        ' The call runs on the UI thread inside Watch, which records the windows opened meanwhile
        ' and passes them to onShown.
        Return OnUI(Function() Watch(Sub() m.Invoke(c, {EventArgs.Empty}), onShown))
    End Function
End Class
