Imports System.IO

''' <summary>The single-item, time-slot and code tabs: the item list fgMenuItem and its reports.</summary>
Public Class ItemTests
    ' The item list files lie beside the program, App.Path: under the test host, the host's folder.
    Private Shared ReadOnly ListFile As String = Path.Combine(App.Path, "AP309FGMenuItem.txt")
    ''' <summary>
    ''' The clear button saves the emptied list here, with a header line and the row numbers.
    ''' </summary>
    Private Shared ReadOnly CsvFile As String = Path.Combine(App.Path, "fgMenuItem.CSV")

    ''' <summary>
    ''' 不印 has KPType NI, 套餐 has an ItemType, and 折價 lies in type 3, which has no MENUTYPE row. This
    ''' lets the reports be seen to skip them.
    ''' </summary>
    Private Const Menu As String = "INSERT INTO MENUTYPE (TypeNo, TypeName) VALUES (1, '主餐'), (2, '飲料');" &
        "INSERT INTO MENUITEM (TypeNo, ItemNo, ItemName, Price1, KPType, ItemType) VALUES " &
        "(1, 1, '牛排', 100, 'K1', ''), (1, 2, '雞排', 80, 'K1', ''), (2, 1, '紅茶', 30, 'K2', ''), " &
        "(2, 2, '不印', 10, 'NI', ''), (2, 3, '套餐', 50, 'K2', 'A1'), (3, 1, '折價', -20, 'K1', '')"

    Private Shared Function Orders(ParamArray psRows() As String) As String
        ' One multi-row ORDERI insert, so each row string must give its ten values in the listed
        ' column order.
        Return "INSERT INTO ORDERI (OrderDate, OPDate, OrderTime, ItemName, ItemCode, PriceType, Qty, Amt, Remark, TblName) VALUES " &
            String.Join(", ", psRows)
    End Function

    ''' <summary>A window whose item list holds the given names, as the start reads them from the file.</summary>
    Private Shared Function WithItems(ByVal psDateB As String, ByVal psDateE As String, ParamArray psItems() As String) As fmAP309
        ' The window reads the list when it starts, so the file is written first, in the system
        ' default encoding. It is deleted at once so it does not reach other tests.
        File.WriteAllLines(ListFile, psItems, Text.Encoding.Default)
        Try
            Return StartWindow(psDateB, psDateE)
        Finally
            File.Delete(ListFile)
        End Try
    End Function

    Private Shared Function PickItems(ParamArray psNames() As String) As Func(Of Form, Boolean)
        Return Function(frm)
                   Dim m = TryCast(frm, fmMenuDisp)
                   If m Is Nothing Then Return False
                   ' Starts below the header row 0 and matches names in column 2. Any other window
                   ' returns False and Watch closes it.
                   For r = 1 To m.fgList.Rows - 1
                       If psNames.Contains(CStr(m.fgList(r, 2))) Then m.fgList.IsSelected(r) = True
                   Next
                   m.cmdOK.PerformClick()
                   Return True
               End Function
    End Function

    Private Shared Function Items(ByVal f As fmAP309) As String
        ' Column 1 of each row below the header, joined by commas, so empty rows show as empty
        ' entries.
        Return OnUI(Function() String.Join(",", Enumerable.Range(1, f.fgMenuItem.Rows - 1).Select(Function(r) CStr(f.fgMenuItem(r, 1)))))
    End Function

    <Fact>
    Public Sub SelectItemAddsPickedItemsAndTheStartReadsThemBack()
        ResetDb(Menu)
        Dim f = WithItems("", "", "牛排")
        Try
            Click(f.cmdSelectItem, PickItems("紅茶", "雞排"))
            ' The picked items follow 牛排 in menu order, 雞排 before 紅茶, not in the order they were
            ' passed, and the list file is rewritten to match.
            Assert.Equal("牛排,雞排,紅茶", Items(f))
            Assert.Equal({"牛排", "雞排", "紅茶"}, File.ReadAllLines(ListFile, Text.Encoding.Default))
            OnUI(Sub() f.Close())
            f = StartWindow()
            Assert.Equal("牛排,雞排,紅茶", Items(f))
        Finally
            OnUI(Sub() f.Close())
            File.Delete(ListFile)
        End Try
    End Sub

    <Fact>
    Public Sub DeleteClosesTheGapAndClearEmptiesAndSavesTheList()
        ResetDb()
        Dim f = WithItems("", "", "牛排", "雞排", "紅茶")
        Try
            ' Row 2 is 雞排. After the delete, 紅茶 moves up and the last row stays, empty, so there
            ' are still three rows.
            OnUI(Sub() f.fgMenuItem.Row = 2)
            Click(f.cmdDeleteFgMenuItem)
            Assert.Equal("牛排,紅茶,", Items(f))
            Click(f.cmdClearFgMenuItem)
            Assert.Equal(",,", Items(f))
            ' Clearing empties the rows but keeps them, and saves them numbered beneath a header.
            Assert.Equal({"No,品項名稱", "1,", "2,", "3,"}, File.ReadAllLines(CsvFile, Text.Encoding.Default))
        Finally
            OnUI(Sub() f.Close())
            File.Delete(CsvFile)
        End Try
    End Sub

    <Fact>
    Public Sub GroupByRemarkSumsRemarksAndWarnsOfItsPrinter()
        ResetDb(Orders("('2024-03-01', '2024-03-01', '', '牛排', '', '', 2, 200, '五分熟', '')",
                       "('2024-03-02', '2024-03-02', '', '牛排', '', '', 1, 100, '七分熟', '')",
                       "('2024-03-02', '2024-03-02', '', '牛排', '', '', 3, 300, '五分熟', '')",
                       "('2024-03-02', '2024-03-02', '', '牛排', '', '', 1, 100, '', '')",
                       "('2024-03-02', '2024-03-02', '', '紅茶', '', '', 4, 120, '少冰', '')",
                       "('2024-03-04', '2024-03-04', '', '牛排', '', '', 9, 900, '七分熟', '')"))
        ' All items: no empty remark, the largest quantity first. The BK3 printer is not set here.
        Dim f = StartWindow("2024/03/01", "2024/03/03")
        ' 03-04 lies outside the range. With no items listed: 五分熟 2+3 = 5 and 500, 少冰 4 and 120,
        ' 七分熟 only 1 and 100, so the totals are 10 and 720.
        Dim shown = Click(f.cmdGroupByRemark)
        Assert.Contains(shown, Function(s) s.Rows.SequenceEqual({"帳單印表機未安裝:"}))
        Assert.Equal({"   單品備註分析表", "期間: 2024/03/01-2024/03/03", "口味備註#數量#金額",
                      "五分熟#5#500", "少冰#4#120", "七分熟#1#100", "合計總數量: 10", "合計總金額: 720"}, Preview(shown).Rows)
        OnUI(Sub() f.Close())
        ' Listed items only, split by remark, the empty one too.
        f = WithItems("2024/03/01", "2024/03/03", "牛排")
        ' With 牛排 listed, an item column is added and the empty remark is counted: 1+1+5 = 7 and
        ' 700. The order of those rows is the database's, so they are compared after sorting.
        Dim rows = Preview(Click(f.cmdGroupByRemark)).Rows
        Assert.Equal("品項名稱#備註#數量#金額", rows(2))
        Assert.Equal({"牛排##1#100", "牛排#七分熟#1#100", "牛排#五分熟#5#500"}.OrderBy(Function(s) s, StringComparer.Ordinal),
                     rows.Skip(3).Take(3).OrderBy(Function(s) s, StringComparer.Ordinal))
        Assert.Equal({"合計總數量: 7", "合計總金額: 700"}, rows.Skip(6))
        OnUI(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub ItemDaySumPrintsEachListedItemPerDay()
        ResetDb(Orders("('2024-03-01', '2024-03-01', '', '牛排', '', '', 2, 200, '', '')",
                       "('2024-03-01', '2024-03-01', '', '牛排', '', '2', 1, 0, '', '')",
                       "('2024-03-03', '2024-03-03', '', '牛排', '', '3', 1, 50, '', '')",
                       "('2024-03-03', '2024-03-03', '', '紅茶', '', '', 5, 150, '', '')",
                       "('2024-03-04', '2024-03-04', '', '牛排', '', '', 9, 900, '', '')"))
        Dim f = WithItems("2024/03/01", "2024/03/03", "牛排", "雞排")
        OnUI(Sub() f.chkSelectItemOnly.Checked = False)
        ' 03-01 is 2 + 1 = 3 with 200 + 0 = 200, and 03-03 is 1 with 50. Every day in the range
        ' prints, even with no sales, and 雞排 prints a block of zeros.
        Dim p = Preview(Click(f.cmdItemDaySum))
        Assert.Equal({"期間: 2024/03/01-2024/03/03", "單品統計: 牛排", "日期#數量#總金額",
                      "03-01(五)#3#200", "03-02(六)#0#0", "03-03(日)#1#50", "合計總數量: 4", "合計總金額: 250", "",
                      "期間: 2024/03/01-2024/03/03", "單品統計: 雞排", "日期#數量#總金額",
                      "03-01(五)#0#0", "03-02(六)#0#0", "03-03(日)#0#0", "合計總數量: 0", "合計總金額: 0", ""}, p.Rows)
        OnUI(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub PrintByItemName3SumsEveryMenuItemPerDayAndCategory()
        ResetDb(Menu, Orders("('2024-03-01', '2024-03-01', '', '牛排', '', '', 2, 200, '', '')",
                       "('2024-03-02', '2024-03-02', '', '牛排', '', '', 1, 90, '', '')",
                       "('2024-03-02', '2024-03-02', '', '紅茶', '', '', 4, 120, '', '')",
                       "('2024-02-29', '2024-02-29', '', '紅茶', '', '', 7, 210, '', '')",
                       "('2024-03-02', '2024-03-02', '', '不印', '', '', 1, 10, '', '')"))
        Dim f = StartWindow("2024/03/01", "2024/03/02")
        ' The unit price is MENUITEM's 100, while the total is the order amounts, 200 + 90 = 290.
        ' 雞排 prints with zeros. 不印, 套餐, 折價 and the 02-29 紅茶 line are absent.
        Assert.Equal({"統計期間#2024/03/01#2024/03/02", "項目名稱#1#2#數量#單價#總價",
                      "牛排#2#1#3#100#290", "雞排#0#0#0#80#0", "主餐 小計###3##290",
                      "紅茶#0#4#4#30#120", "飲料 小計###4##120"}, Preview(Click(f.cmdPrintByItemName3)).Rows)
        OnUI(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub PrintItemMonthSumsListedItemsByOPDate()
        ResetDb(Orders("('2024-03-01', '2024-03-01', '', '牛排', '', '', 2, 200, '', '')",
                       "('2024-03-01', '2024-03-03', '', '牛排', '', '', 1, 100, '', '')",
                       "('2024-03-02', '2024-03-02', '', '紅茶', '', '', 4, 120, '', '')",
                       "('2024-03-02', '2024-03-04', '', '紅茶', '', '', 5, 150, '', '')",
                       "('2024-03-02', '2024-03-02', '', '雞排', '', '', 3, 240, '', '')"))
        Dim f = WithItems("2024/03/01", "2024/03/03", "牛排", "紅茶")
        ' Day columns follow OPDate: 牛排's second line falls on day 3, and 紅茶's 03-04 line drops
        ' out even though its OrderDate is 03-02. 雞排 is not listed.
        Assert.Equal({"單品月統計表", "統計期間: 2024/03/01 至 2024/03/03", "品名#1#2#3#總數#總金額",
                      "牛排#2##1#3#300", "紅茶##4##4#120", "合計#2#4#1#7#420"}, Preview(Click(f.cmdPrintItemMonth)).Rows)
        OnUI(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub ItemTimeRptCountsAPickedProductPerSlotAndDay()
        ResetDb(Menu, "INSERT INTO RPTTIMESET (ListNo, RptTimeName, TimeB, TimeE) VALUES " &
                "(1, '午餐', '11:00', '13:59'), (2, '宵夜', '23:00', '00:30')",
                Orders("('2024-03-01', '2024-03-01', '11:00:00', '牛排', '', '', 2, 0, '', '')",
                       "('2024-03-01', '2024-03-01', '13:59:30', '牛排', '', '', 1, 0, '', '')",
                       "('2024-03-02', '2024-03-02', '23:30:00', '牛排', '', '', 1, 0, '', '')",
                       "('2024-03-02', '2024-03-02', '00:15:00', '牛排', '', '', 2, 0, '', '')",
                       "('2024-03-02', '2024-03-02', '15:00:00', '牛排', '', '', 8, 0, '', '')",
                       "('2024-03-02', '2024-03-02', '12:00:00', '紅茶', '', '', 6, 0, '', '')",
                       "('2024-03-03', '2024-03-03', '12:00:00', '牛排', '', '', 5, 0, '', '')"))
        Dim f = StartWindow("2024/03/01", "2024/03/02")
        Dim p = Preview(Click(f.cmdItemTimeRpt, PickItems("牛排")))
        ' 13:59:30 counts in 午餐, and 宵夜 crosses midnight, so 23:30 and 00:15 give 1 + 2 = 3. The
        ' 15:00 line is in no slot. Averages divide by the two days: 3/2 = 1.5 and 6/2 = 3.0.
        Assert.Equal({"單品時段分析", "品名:牛排", "時段別#1#2#平均#總數",
                      "午餐#3##1.5#3", "宵夜##3#1.5#3", "合計#3#3#3.0#6"}, p.Rows)
        OnUI(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub ItemCodeRptSumsCodesInRangeForATableType()
        ResetDb("INSERT INTO TBLINFO (TblName, TblType, AreaNo) VALUES ('T1', '內用', 1), ('T2', '外帶', 1), ('T9', '外帶', 95)",
                Orders("('2024-03-01', '2024-03-01', '', '牛排', 'A01', '', 2, 200, '', 'T1')",
                       "('2024-03-02', '2024-03-02', '', '牛排', 'A01', '', 1, 100, '', 'T9')",
                       "('2024-03-02', '2024-03-02', '', '牛排', 'A01', '', 4, 400, '', 'T2')",
                       "('2024-03-02', '2024-03-02', '', '紅茶', 'A02', '', 3, 90, '', 'T1')",
                       "('2024-03-02', '2024-03-02', '', '雞排', 'A03', '', 5, 400, '', 'X')",
                       "('2024-03-02', '2024-03-02', '', '可樂', 'B01', '', 6, 180, '', 'T1')",
                       "('2024-03-02', '2024-03-02', '', '白飯', '', '', 7, 70, '', 'T1')",
                       "('2024-03-05', '2024-03-05', '', '紅茶', 'A02', '', 8, 240, '', 'T1')"))
        Dim f = StartWindow("2024/03/01", "2024/03/03")
        OnUI(Sub()
                 f.txtCodeB.Text = "A01" : f.txtCodeE.Text = "A09"
                 f.txtItemCodeTblType.Text = "內用" : f.chkItemCodeTblType.Checked = True
             End Sub)
        ' 牛排 is T1's 2 plus T9's 1, so T9 counts despite its 外帶 type while T2 does not. Table X,
        ' code B01, the empty code and the 03-05 line all drop out: 3 + 3 = 6 and 300 + 90 = 390.
        Assert.Equal({"   代碼期間統計表", "期間: 2024/03/01-2024/03/03", "代碼: A01-A09", "類別: 內用", "品項#數量#金額",
                      "A01牛排#3#300", "A02紅茶#3#90", "合計總數量: 6", "合計總金額: 390"}, Preview(Click(f.cmdItemCodeRpt)).Rows)
        OnUI(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub MistakesShowTheirMessages()
        ResetDb(Menu)
        Dim f = StartWindow("2024/03/05", "2024/03/01")
        For Each b In {f.cmdPrintByItemName3, f.cmdItemTimeRpt}
            ' The end date lies before the start: no window opens, and the message goes to lblMsg.
            Assert.Empty(Click(b))
            Assert.Equal("結束日期比開始日期大, 請檢查", f.lblMsg.Text)
        Next
        ' The same mistake gives this report a message of its own.
        Assert.Empty(Click(f.cmdPrintItemMonth))
        Assert.Equal("統計日期輸入錯誤", f.lblMsg.Text)
        ' 03-05 to 04-05 spans more than 31 days.
        OnUI(Sub() f.txtDateE.Text = "2024/04/05")
        For Each b In {f.cmdPrintByItemName3, f.cmdItemTimeRpt}
            Assert.Empty(Click(b))
            Assert.Equal("查詢的天數不得大於31天", f.lblMsg.Text)
        Next
        ' cmdPrintItemMonth leaves a range over 31 days without a word; with none listed it says so.
        OnUI(Sub() f.txtDateE.Text = "2024/03/06")
        Assert.Empty(Click(f.cmdPrintItemMonth))
        Assert.Equal("請先選擇要統計的單品", f.lblMsg.Text)
        ' The product picker closed without a pick: cmdItemTimeRpt shows no report.
        Assert.IsType(Of fmMenuDisp)(Assert.Single(Click(f.cmdItemTimeRpt)).Form)
        ' The saved printer is not installed: both reports warn and still preview.
        SaveSetting("AP7", "KP", "CPrinter", "NoSuchPrinter")
        Try
            For Each b In {f.cmdItemDaySum, f.cmdItemCodeRpt}
                Dim shown = Click(b)
                Assert.Contains(shown, Function(s) s.Rows.SequenceEqual({"帳單印表機未安裝:NoSuchPrinter"}))
                Preview(shown)
            Next
        Finally
            ' ResetDb saves PDF only when it first connects, so the setting must be put back here
            ' for the tests that follow.
            SaveSetting("AP7", "KP", "CPrinter", "PDF")
            OnUI(Sub() f.Close())
        End Try
    End Sub
End Class
