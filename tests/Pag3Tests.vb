''' <summary>
''' Checks three pag3 reports against hand-built rows: the per-bill discount list, the per-item
''' discount against list price, and the totals of chosen discount coupons. Each test reloads the
''' database, opens the window on March 2024, clicks one button and reads the preview's rows, so no
''' test depends on another's data. Body cuts a preview down to the rows under its table head, so
''' the expected lists can skip the title rows that hold the store ID or period.
''' </summary>
Public Class Pag3Tests
    ''' <summary>The preview's rows after the report's header row (the table head), as shown.</summary>
    Private Function Body(ByVal s As Shown, ByVal head As String) As List(Of String)
        ' When head is absent IndexOf gives -1, so Skip(0) keeps every row and the assertion fails
        ' while showing the whole preview.
        Return s.Rows.Skip(s.Rows.IndexOf(head) + 1).ToList()
    End Function

    <Fact>
    Public Sub DiscountCheckListsDiscountedBillsByDay()
        ' Only A001 and A003 appear: A002 has no discount and A004 falls in April. Besides 湯 (S2)
        ' and 茶 (A1), which the head names, the expected detail also leaves out 蛋糕 (S3) and 加點
        ' (SX).
        ResetDb("INSERT INTO OCHECK (CheckNo, CheckDate, CheckAmt, Discount, VIPNo, Remark) VALUES " &
                "('A001', '2024-03-02', 1000, 100, 'V9', '生日'), ('A002', '2024-03-02', 500, 0, '', '無折'), " &
                "('A003', '2024-03-05', 800, 50, '', '老客'), ('A004', '2024-04-01', 900, 30, '', '下月')",
                "INSERT INTO ORDERI (RefCheckNo, ItemName, ItemType, Qty) VALUES " &
                "('A001', '牛排', 'S1', 2), ('A001', '湯', 'S2', 2), ('A001', '咖啡', '', 1), ('A002', '麵', 'S1', 1), " &
                "('A003', '麵', 'SN', 1), ('A003', '茶', 'A1', 1), ('A003', '蛋糕', 'S3', 1), ('A003', '加點', 'SX', 1), ('A003', '果汁', 'J', 3)")
        Dim f = StartWindow("2024/03/01", "2024/03/31")
        Dim p = Preview(Click(f.cmdDiscountCheck))
        Assert.Equal(gStoreID & "-帳單折扣分析表", p.Rows(1))
        Assert.Equal("營業期間: 2024/03/01 至 2024/03/31", p.Rows(2))
        ' Day rows sum the quantities shown: 2 + 1 = 3 on 03-02 and 1 + 3 = 4 on 03-05. The
        ' closing 合計 is 100 + 50 = 150.
        Assert.Equal({"2024/03/02#A001#1000#100#  生日 VIP:V9", "####牛排 x 2", "####咖啡 x 1",
                      "2024/03/02#日折扣總額:100#單品小計:3, 主餐(S1)日小計:2",
                      "2024/03/05#A003#800#50#  老客", "####麵 x 1", "####果汁 x 3",
                      "2024/03/05#日折扣總額:50#單品小計:4, 主餐(S1)日小計:1",
                      "##合計#150", ""}, Body(p, " 日期#帳單號#結帳額#折 扣# 備註 會員編號 / 明 細(不含S2/A1)"))
        OnUI(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub ItemDiscountCheckComparesWithTheListPrice()
        ' Expected list prices are 300 for the D1 and T1 lines and 350 for 大份折扣, which matches
        ' Price2, whose caption 大 it contains. The price-type 1 line, the unbilled 03-04 line and
        ' the April line do not appear.
        ResetDb("INSERT INTO MENUTYPE (TypeNo, TypeName, Price2Cap, Price3Cap) VALUES (1, '主餐', '大', '特')",
                "INSERT INTO MENUITEM (TypeNo, ItemNo, ItemName, Price1, Price2, Price3) VALUES (1, 1, '牛排', 300, 350, 400)",
                "INSERT INTO OCHECK (CheckNo, CheckDate, CheckAmt, CustTotal) VALUES ('A001', '2024-03-02', 820, 2), ('A002', '2024-03-03', 500, 1)",
                "INSERT INTO ORDERI (OrderDate, TypeNo, ItemName, PriceType, PriceCap, Price, Qty, Amt, RefCheckNo) VALUES " &
                "('2024-03-02', 1, '牛排', 'D1', '員工價', 250, 2, 500, 'A001'), ('2024-03-02', 1, '牛排', 'D', '大份折扣', 320, 1, 320, 'A001'), " &
                "('2024-03-03', 1, '牛排', 'T1', '招待', 200, 1, 200, 'A002'), ('2024-03-03', 1, '牛排', '1', '', 300, 1, 300, 'A002'), " &
                "('2024-03-04', 1, '牛排', 'D2', '外帶', 300, 1, 300, ''), ('2024-04-01', 1, '牛排', 'D1', '員工價', 250, 1, 250, 'A009')")
        Dim f = StartWindow("2024/03/01", "2024/03/31")
        ' 折價 is (list - unit) × qty: (300 - 250) × 2 = 100, 350 - 320 = 30 and 300 - 200 = 100.
        ' The footer gives 820 + 500 = 1320 of bill amounts, 4 pieces and 230 off.
        Dim p = Preview(Click(f.cmdItemDiscountCheck))
        Assert.Equal(gStoreID & "-單品折扣分析表", p.Rows(1))
        ' A T price type takes its list price as D does.
        Assert.Equal({"2024/03/02#A001#820#2#牛排-員工價#300#250#2#100", "2024/03/02#A001###牛排-大份折扣#350#320#1#30",
                      "2024/03/03#A002#500#1#牛排-招待#300#200#1#100", "#合計#1320####小計#4#230", ""},
                     Body(p, " 日期#帳單號#消費額#客數# 品項名稱-價別#原價#單價#數量#折價"))
        OnUI(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub PrintSItemTotalsTheSelectedDiscountItems()
        ' The three coupons have negative list prices, so they count as discount items and 牛排 does
        ' not. In March 折價券50 sold 1 + 2 on 03-02 and 1 on 03-04, while 折價券100 sold only in
        ' February.
        ResetDb("INSERT INTO MENUTYPE (TypeNo, TypeName) VALUES (9, '折扣')",
                "INSERT INTO MENUITEM (TypeNo, ItemNo, ItemName, Price1) VALUES (9, 1, '折價券50', -50), (9, 2, '折價券100', -100), " &
                "(9, 3, '折價券10', -10), (1, 1, '牛排', 300)",
                "INSERT INTO ORDERI (OrderDate, ItemName, Qty, Amt) VALUES ('2024-03-02', '折價券50', 1, -50), ('2024-03-02', '折價券50', 2, -100), " &
                "('2024-03-04', '折價券50', 1, -50), ('2024-04-01', '折價券50', 1, -50), ('2024-02-28', '折價券100', 1, -100), " &
                "('2024-03-02', '折價券10', 1, -10)")
        Dim f = StartWindow("2024/03/01", "2024/03/31")
        Assert.Equal(4, f.fgSItem.Rows)
        OnUI(Sub()
                 ' With chkSItemSelect set, only ticked rows print. In type-then-item order these
                 ' are 折價券50 and 折價券100, so 折價券10 is absent.
                 f.chkSItemSelect.Checked = True
                 f.fgSItem.IsSelected(1) = True
                 f.fgSItem.IsSelected(2) = True
             End Sub)
        Dim p = Preview(Click(f.cmdPrintSItem))
        Dim head = " 項目名稱#日期#數量#總金額"
        ' The two 03-02 lines merge into 3 and -150. A selected coupon with no March rows still
        ' gets a head and 無資料.
        Assert.Equal({"折價卷抵用統計表", "統計期間: 2024/03/01 至 2024/03/31",
                      head, "折價券50#2024/03/02#3#-150", "#2024/03/04#1#-50", "折價券50#合計: #4#-200",
                      head, "折價券100#無資料"}, p.Rows)
        OnUI(Sub() f.Close())
    End Sub

    <Fact>
    Public Sub PrintSItemWithoutDiscountItemsSaysSo()
        ' With only a positive price no item qualifies, so the click opens no window and reports
        ' through lblMsg.
        ResetDb("INSERT INTO MENUITEM (TypeNo, ItemNo, ItemName, Price1) VALUES (1, 1, '牛排', 300)")
        Dim f = StartWindow("2024/03/01", "2024/03/31")
        Assert.Empty(Click(f.cmdPrintSItem))
        Assert.Equal("無折價項目..", f.lblMsg.Text)
        OnUI(Sub() f.Close())
    End Sub
End Class
