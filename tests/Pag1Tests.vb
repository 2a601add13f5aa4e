Imports System.IO
Imports System.Text

''' <summary>The menu-category tab (pag1): March 2024, categories 1 主餐 and 2 飲料 (9 has no MENUTYPE row).</summary>
Public Class Pag1Tests
    ' Rows: (date, type, item, price type, price cap, price, qty, amt, item type, RefKPType, service type).
    ' Left out by date: 04-01. RefKPType NI: 03-11. ItemType NI: 03-14. Negative price: 03-12. Zero price: 03-10.
    Private Shared ReadOnly Rows As String() = {
        "INSERT INTO MENUTYPE (TypeNo, TypeName, Price2Cap, Price3Cap) VALUES (1, '主餐', '大', '特'), (2, '飲料', '', '')",
        "INSERT INTO MENUITEM (TypeNo, ItemNo, ItemName, Price1, Price2, Price3, Remark) VALUES " &
        "(1, 1, '牛排', 300, 350, 400, ''), (1, 2, '雞排', 0.01, 0, 0, ''), (1, 3, '沙拉', 80, 0, 0, ''), " &
        "(1, 4, '紙袋', 0, 0, 0, '*NP'), (2, 1, '紅茶', 30, 35, 0, '')",
        "INSERT INTO ORDERI (OrderDate, TypeNo, ItemName, PriceType, PriceCap, Price, Qty, Amt, ItemType, RefKPType, ServType) VALUES " &
        "('2024-03-05', 1, '牛排', '1', '', 300, 2, 600, '', '', ''), ('2024-03-06', 1, '牛排', 'D', '特價', 250, 1, 250, '', '', '外帶'), " &
        "('2024-03-07', 1, '雞排', '1', '', 50, 1, 50, '', '', '外帶'), ('2024-03-08', 1, '漢堡', '1', '', 100, 1, 100, '', '', ''), " &
        "('2024-03-09', 2, '紅茶', '2', '', 35, 3, 105, '', '', '外帶'), ('2024-03-10', 2, '紅茶', '1', '', 0, 1, 0, '', '', ''), " &
        "('2024-04-01', 1, '牛排', '1', '', 300, 5, 1500, '', '', ''), ('2024-03-11', 1, '牛排', '1', '', 300, 1, 300, '', 'NI', ''), " &
        "('2024-03-12', 1, '牛排', '1', '', -300, 1, -300, '', '', ''), ('2024-03-13', 9, '炒麵', '1', '', 80, 1, 80, '', '', ''), " &
        "('2024-03-14', 2, '紅茶', '1', '', 30, 1, 30, 'NI', '', '')"}

    Private Function Start(ParamArray more() As String) As fmAP309
        ResetDb(Rows.Concat(more).ToArray())
        Return StartWindow("2024/03/01", "2024/03/31")
    End Function

    Private Shared Function Lines(ByVal shown As List(Of Shown)) As String()
        Return Preview(shown).Rows.ToArray()
    End Function

    <Fact>
    Public Sub TypeRpt2ColListsEachCategoryWithListPrices()
        Dim f = Start()
        OnUI(Sub() f.chkAmtNo0.Checked = True)
        Dim hd = "品項名稱#原價#數量#銷售額"
        ' 特價 holds Price3Cap 特: price3; 雞排's 0.01 and 漢堡 (no MENUITEM row) give NA; zero price left out.
        Assert.Equal({"店名: 001", "期間: 2024/03/01-2024/03/31", " (本表不含預收/抵扣及支出項)",
                      hd, "牛排#300#2#600", "牛排-特價#400#1#250", "雞排#NA#1#50", "漢堡#NA#1#100", "類別: 主餐#合計#5#1,000",
                      hd, "紅茶#35#3#105", "類別: 飲料#合計#3#105",
                      hd, "炒麵#NA#1#80", "類別: (取消)#合計#1#80",
                      " [銷售金額合計:1,185] -(不含預收/抵扣及支出項)"}, Lines(Click(f.cmdTypeRpt_2Col)))
        OnUI(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub TypeOrder2ListsTheSelectedCategoryThenTheRest()
        ' 紅茶 at price 2 sold in printed 主餐 too: the 已刪除(NA) section counts only 飲料's 3 / 105.
        Dim f = Start("INSERT INTO ORDERI (OrderDate, TypeNo, ItemName, PriceType, PriceCap, Qty, Amt) VALUES ('2024-03-16', 1, '紅茶', '2', '', 1, 35)")
        OnUI(Sub()
                 f.chkPrintSelect.Checked = True
                 f.fgType.IsSelected(1) = True
             End Sub)
        Dim hd = "項#單品名稱#數量#金額"
        ' No filter but the dates: the NI, negative and zero-price rows count too.
        Assert.Equal({"類別銷售盤點表", "店別: 001", "期間: 2024/03/01-2024/03/31",
                      "類別: 主餐(編號1)", hd, "1#牛排#4#600", "1#牛排-特價#1#250", "2#雞排#1#50", "X#漢堡#1#100", "X#紅茶#1#35", "#合計#8#1,035", "",
                      "類別: 已刪除(NA)", hd, "1#紅茶#2#30", "1#紅茶#3#105", "X#炒麵#1#80", "#合計#6#215", "",
                      "*(項次欄若是X,表示那個項目已經被刪除掉, 不存在現有MENU中了)*", "", " [銷售金額合計:1,250] "},
                     Lines(Click(f.cmdTypeOrder2)))
        OnUI(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub PrintTM88ListsMenuItemsAndSavesTheCsv()
        Dim f = Start()
        OnUI(Sub()
                 f.chkPrintSelect.Checked = True
                 f.fgType.IsSelected(1) = True
             End Sub)
        ' App.Path & "\..\DAT\": a deployment has DAT beside the program's folder.
        Dim dat = Path.GetFullPath(Path.Combine(OnUI(Function() App.Path), "..", "DAT"))
        Dim made = Not Directory.Exists(dat)
        Dim csv = Path.Combine(dat, "類別銷售統計表.CSV")
        Try
            Directory.CreateDirectory(dat)
            ' 沙拉 sold nothing, 紙袋 is *NP, 漢堡 is off the menu; 牛排 counts the NI and negative rows.
            Assert.Equal({"品 項 名 稱#數量#金額", "牛排#5#850", "雞排#1#50", "沙拉#0#0", "漢堡#1#100", "合 計:#7#1,000",
                          "總 金 額 = 1,000"}, Lines(Click(f.cmdPrint_TM88)))
            Dim text = File.ReadAllText(csv, Encoding.Default)
            Assert.Contains("類 別,主餐", text)
            Assert.Contains("牛排,5,850", text)
            Assert.Contains("合 計:,7,""1,000""", text)
            Assert.DoesNotContain("紅茶", text)
        Finally
            File.Delete(csv)
            If made Then Directory.Delete(dat)
            OnUI(Sub() f.Close())
        End Try
    End Sub

    <Fact>
    Public Sub SaleOutRptSharesRevenueByServiceType()
        Dim f = Start()
        ' 1,215 without the 04-01, NI and negative rows: 810 dine-in (blank), 405 外帶.
        Assert.Equal({"內用外帶統計表", "店名: 001", "期間: 2024/03/01-2024/03/31", "(不含預收/抵扣及支出項)", "項  目#金額#比率",
                      "內用#810#66.66%", "外帶#405#33.33%", " 合 計#1,215#100%"}, Lines(Click(f.cmdSaleOutRpt)))
        OnUI(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub ItemMenuTypeCheckReportsItemsOutOfTheirCategory()
        Dim f = Start("INSERT INTO ORDERI (OrderDate, TypeNo, ItemName) VALUES ('2024-03-15', 1, '紅茶'), ('2024-03-15', 1, '------')")
        Dim rows = Lines(Click(f.cmdItemMenuTypeCheck))
        Assert.Equal({"類別差異檢查表", "", "期間: 2024/03/01-2024/03/31", "", "項目名稱#備註"}, rows.Take(5))
        Assert.Equal({"漢堡#已不在類別:1內", "炒麵#已不在類別:9內", "紅茶#已不在類別:1內", "紅茶#重覆類別> 2/1"}.OrderBy(Function(s) s),
                     rows.Skip(5).OrderBy(Function(s) s))
        OnUI(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub ItemMenuTypeCheckStopsWithoutAnInstalledPrinter()
        Dim f = Start()
        Try
            SaveSetting("AP7", "KP", "CPrinter", "NoSuchPrinter")
            Dim shown = Click(f.cmdItemMenuTypeCheck)
            Assert.Equal("帳單印表機未安裝:NoSuchPrinter", Assert.Single(shown).Rows.Single())
        Finally
            SaveSetting("AP7", "KP", "CPrinter", "PDF")
            OnUI(Sub() f.Close())
        End Try
    End Sub
End Class
