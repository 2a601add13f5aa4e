''' <summary>
''' Tests the reports on complimentary order lines against one fixed set of order lines, mostly from
''' March 2024. Seed rebuilds the tables with those lines. Report opens the window on March 2024,
''' runs an optional setUp, clicks the chosen button and returns the preview grid's rows, with cells
''' joined by "#". Tests compare those rows with the exact lines each report must print. HasRun
''' checks one group's run of lines where the handler leaves the order of groups to the database,
''' and onShown lets a test answer the item picker that a click opens.
''' </summary>
Public Class FreeTests
    ' Complimentary lines (Price > 0, Amt = 0) in March 2024: 試吃 牛排 2x300 (U1, K1), 招待 紅茶 3x50
    ' (U2, K2, DelMark 1), 招待 牛排-大 1x300 (U1, K1), 招待 綠茶 2x40 (U2, K2, DelMark t). Left out: a
    ' paid 牛排, a returned 牛排 (Qty -1) and an April 紅茶.
    Private Sub Seed()
        ' DelMark is stored as T, 1, lower-case t or empty, so reports that filter on it can be
        ' told apart. The PriceCap 大 makes the item print as 牛排-大.
        ResetDb("INSERT INTO ORDERI (OrderDate, OrderTime, FileDate, TypeNo, ItemName, PriceCap, Price, Qty, Amt, Remark, RefKPType, RefCheckNo, TblName, OrderUserID, DelMark) VALUES " &
                "('2024-03-05', '12:30:00', '2024-03-05 12:30', 1, '牛排', '', 300, 2, 0, '試吃', 'K1', 'C1', 'A1', 'U1', 'T'), " &
                "('2024-03-05', '13:00:00', '2024-03-05 13:00', 2, '紅茶', '', 50, 3, 0, '招待', 'K2', 'C2', 'A2', 'U2', '1'), " &
                "('2024-03-06', '18:00:00', '2024-03-06 18:00', 1, '牛排', '大', 300, 1, 0, '招待', 'K1', 'C3', 'A3', 'U1', 'T'), " &
                "('2024-03-07', '18:05:00', '2024-03-07 18:05', 2, '綠茶', '', 40, 2, 0, '招待', 'K2', 'C3', 'A3', 'U2', 't'), " &
                "('2024-03-05', '12:40:00', '2024-03-05 12:40', 1, '牛排', '', 300, 1, 300, '', 'K1', 'C1', 'A1', 'U1', 'T'), " &
                "('2024-03-06', '18:10:00', '2024-03-06 18:10', 1, '牛排', '', 300, -1, -300, '客訴', 'K1', 'C3', 'A3', 'U1', ''), " &
                "('2024-04-01', '12:00:00', '2024-04-01 12:00', 2, '紅茶', '', 50, 5, 0, '招待', 'K2', 'C9', 'A1', 'U2', 't')",
                "INSERT INTO MENUTYPE (TypeNo, TypeName) VALUES (1, '主餐'), (2, '飲料')",
                "INSERT INTO MENUITEM (TypeNo, ItemNo, ItemName, Price1) VALUES (1, 1, '牛排', 280), (2, 1, '紅茶', 50), (2, 2, '綠茶', 40)",
                "INSERT INTO CODETBL (CodeType, CodeNo, Dscp) VALUES ('KPTYPE', 'K1', '熱炒'), ('FREETYPE', '1', '主管招待')",
                "INSERT INTO OCHECK (CheckNo, CheckAmt) VALUES ('C1', 1000), ('C3', 760)")
    End Sub

    ''' <summary>Seeds, opens March 2024, clicks; no error message may show; the preview's rows come back.</summary>
    Private Function Report(ByVal pick As Func(Of fmAP309, Button), Optional ByVal onShown As Func(Of Form, Boolean) = Nothing,
                            Optional ByVal setUp As Action(Of fmAP309) = Nothing) As String()
        Seed()
        Dim f = StartWindow("2024/03/01", "2024/03/31")
        ' setUp runs after the window is shown and before the click, so a checkbox it sets is seen
        ' by the handler.
        If setUp IsNot Nothing Then OnUI(Sub() setUp(f))
        Dim shown = Click(pick(f), onShown)
        OnUI(Sub() f.Close())
        ' A frmMsg means the handler caught an error, so its preview cannot be trusted to be
        ' complete.
        Assert.DoesNotContain(shown, Function(s) TypeOf s.Form Is frmMsg)
        Return Preview(shown).Rows.ToArray()
    End Function

    ' Rows of a group whose place among the groups the handler leaves to the database.
    Private Sub HasRun(ByVal rows() As String, ParamArray lines() As String)
        ' lines(0) is the group heading and must appear. The rows from there on must equal the
        ' given lines in order.
        Dim i = Array.IndexOf(rows, lines(0))
        Assert.True(i >= 0, lines(0))
        Assert.Equal(lines, rows.Skip(i).Take(lines.Length).ToArray())
    End Sub

    <Fact>
    Public Sub FreeTypeSumGroupsByRemarkAndItem()
        Dim r = Report(Function(f) f.cmdFreeTypeSum)
        ' The two groups hold 7 + 5 = 12 lines, so two rows lie outside them.
        Assert.Equal(14, r.Length)
        ' 招待: 1×300 + 3×50 + 2×40 = 530 over 6 items. The paid, returned and April lines are left
        ' out.
        HasRun(r, "類別:招待", "項目名稱#數量#金額", "牛排-大#1#300", "紅茶#3#150", "綠茶#2#80", "  [招待]#6#530", "")
        HasRun(r, "類別:試吃", "項目名稱#數量#金額", "牛排#2#600", "  [試吃]#2#600", "")
    End Sub

    <Fact>
    Public Sub FreeTypeListGroupsByRemarkAndDay()
        Dim r = Report(Function(f) f.cmdFreeTypeList)
        Assert.Equal(14, r.Length)
        ' Dates print as month-day with the weekday: 2024-03-05 is a Tuesday (二).
        HasRun(r, "類別:招待", "日期#項目名稱#數量/金額", "03-05(二)#紅茶#3/150", "03-06(三)#牛排-大#1/300",
               "03-07(四)#綠茶#2/80", "[招待] 總數量:6  總金額:530", "")
        HasRun(r, "類別:試吃", "日期#項目名稱#數量/金額", "03-05(二)#牛排#2/600", "[試吃] 總數量:2  總金額:600", "")
    End Sub

    <Fact>
    Public Sub KPortFreeSumsPerDepartment()
        Dim r = Report(Function(f) f.cmdKPortFree)
        ' K2 has no KPTYPE code, so its name is the code plus 廚房.
        Assert.Equal({"部門招待統計表", "統計期間: 2024/03/01 至 2024/03/31", "廚房部門#代號#招待金額",
                      "熱炒#K1#900", "K2廚房#K2#230", "合計:##1,130"}, r)
    End Sub

    <Fact>
    Public Sub FreeItemSumSumsPerItem()
        Dim r = Report(Function(f) f.cmdFreeItemSum)
        ' Lines are summed per item name regardless of price cap: 牛排 2 + 1 = 3, worth 900. The
        ' total quantity is 8.
        Assert.Equal({"單品招待統計表", "期間: 2024/03/01 - 2024/03/31", "", "項目名稱#數量#金額",
                      "牛排#3#900", "紅茶#3#150", "綠茶#2#80", "", "總數量:8,  總金額:1,130"}, r)
    End Sub

    <Fact>
    Public Sub FreeRptUserIDSumsPerUserAndRemark()
        Dim r = Report(Function(f) f.cmdFreeRptUserID)
        ' Each user's remark rows are followed by that user's own total, and U2's 230 is 150 + 80.
        Assert.Equal({"點單人員招待統計表", "統計期間: 2024/03/01 至 2024/03/31", "點單人員#類別#招待金額",
                      "U1#招待#300", "U1#試吃#600", "#合計#900", "U2#招待#230", "#合計#230", "合計:##1,130"}, r)
    End Sub

    <Fact>
    Public Sub FreeTypeByMenuTypeTakesDelMarkTAtMenuPrice()
        ' Only DelMark T/t lines; the value is MENUITEM.Price1 (牛排 280) times the quantity.
        Dim r = Report(Function(f) f.cmdFreeTypeByMenuType)
        ' 牛排 is 2 + 1 = 3 at 280 = 840, and 綠茶 has the lower-case t. The 紅茶 line with DelMark 1 is
        ' left out. 920 = 840 + 80.
        Assert.Equal({"店名: " & gStoreID, "期間: 2024/03/01-2024/03/31", "品  項#單價#數量#金額",
                      "品項名稱#單價#數量#銷售額", "牛排#280#3#840", "類別: 主餐#合計#3#840",
                      "品項名稱#單價#數量#銷售額", "綠茶#40#2#80", "類別: 飲料#合計#2#80", " [試吃金額合計:920]"}, r)
    End Sub

    <Fact>
    Public Sub PrintFreeSubtotalsPerDay()
        Dim r = Report(Function(f) f.cmdPrintFree)
        ' Each day ends with a subtotal row, and the last day's row reads 小計 where the others read
        ' 合計. The grand total is 600 + 150 + 300 + 80 = 1,130.
        Assert.Equal({"#統計期間:#2024/03/01#至#2024/03/31", " 日期#項目名稱#數量#招待金額",
                      "2024/03/05#牛排#2#600", "2024/03/05#紅茶#3#150", "#          合計:#5#750",
                      "2024/03/06#牛排#1#300", "#          合計:#1#300",
                      "2024/03/07#綠茶#2#80", "#         小計:#2#80", "# 招待金額總合計:#1,130"}, r)
    End Sub

    <Fact>
    Public Sub DelMarkListListsFreeAndReturnedLines()
        ' DelMark 1 is a FREETYPE code: its description replaces the remark, and /退:1 follows.
        Dim r = Report(Function(f) f.cmdDelMarkList)
        ' The returned line (Qty -1) shows as 退 with its remark, and the paid 12:40 line is
        ' absent.
        Assert.Equal({"營業期間: 2024/03/01 至 2024/03/31", "日期#時間#項目名稱#單號#桌號#數量#點單人#說明",
                      "03-05#12:30:00#牛排#C1#A1#2#U1#招待:試吃", "03-05#13:00:00#紅茶#C2#A2#3#U2#主管招待/退:1",
                      "03-06#18:00:00#牛排-大#C3#A3#1#U1#招待:招待", "03-06#18:10:00#牛排#C3#A3#-1#U1#退:客訴",
                      "03-07#18:05:00#綠茶#C3#A3#2#U2#招待:招待"}, r)
    End Sub

    <Fact>
    Public Sub DelMarkListWithNoRowsSaysSo()
        Seed()
        Dim f = StartWindow("2024/02/01", "2024/02/29")
        ' February holds no order lines, so the preview still opens, with only two rows, and
        ' lblMsg says so.
        Dim r = Preview(Click(f.cmdDelMarkList)).Rows
        Assert.Equal("沒有查詢到資料", f.lblMsg.Text)
        Assert.Equal(2, r.Count)
        OnUI(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub AnEndDateThatIsNoDateShowsTheErrorAndNoReport()
        Seed()
        Dim f = StartWindow("2024/03/01", "abc")
        For Each b In {f.cmdDelMarkList, f.cmdPrintFree, f.cmdItemReturn_2Col}
            ' Each handler's caught error is the only window shown, and its text starts with the
            ' handler's name and a colon.
            Assert.StartsWith(b.Name & "_Click:", Assert.Single(Click(b)).Rows(0))
        Next
        OnUI(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub PrintFree1ListsOnlyThePickedItems()
        ' 牛排 (row 1) and 綠茶 (row 3) picked in the menu; the bill amount comes from OCHECK.
        Dim r = Report(Function(f) f.cmdPrintFree1,
                       Function(w)
                           Dim m = TryCast(w, fmMenuDisp)
                           If m Is Nothing Then Return False
                           ' Selects grid rows 1 and 3, then OK closes the picker. Returning True
                           ' keeps Watch from closing it again.
                           m.fgList.IsSelected(1) = True
                           m.fgList.IsSelected(3) = True
                           m.cmdOK.PerformClick()
                           Return True
                       End Function,
                       Sub(f) f.chkSelectFRitem.Checked = True)
        ' The unpicked 紅茶 line is left out, and the bill amount is OCHECK's, so C1 is 1000 and C3
        ' is 760. Totals are 2+1+2 = 5 and 600+300+80 = 980.
        Assert.Equal({"#統計期間:#2024/03/01#至#2024/03/31", "日期#時間#項目名稱#單號#桌號#帳單金額#數量#金額#點單人#說明",
                      "24-03-05#12:30#牛排#C1#A1#1000#2#600#U1#試吃", "24-03-06#18:00#牛排#C3#A3#760#1#300#U1#招待",
                      "24-03-07#18:05#綠茶#C3#A3#760#2#80#U2#招待", "####合計:##5#980"}, r)
    End Sub
End Class
