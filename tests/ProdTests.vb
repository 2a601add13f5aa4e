''' <summary>
''' Exercises the production reports built from PRODRPT and PRODI over one two-category menu. Run
''' loads the shared Menu rows, opens the window on March 2024, clicks the button that pick returns
''' and hands back the preview. It closes the window in Finally even when the click throws. ByType
''' rebuilds the layout shared by the by-category reports, so each test lists only its item and
''' subtotal rows.
''' </summary>
Public Class ProdTests
    ' 牛排 and 雞排 (no ItemType) are 主餐, 紅茶 and 小菜 (price 0.01, printed NA) 飲料; 舊菜 (no
    ' MENUITEM) is (取消); 停售 (KPType NI), 套餐 (ItemType NI) and rows outside March are left out.
    Private Shared ReadOnly Menu As String() = {
        "INSERT INTO MENUTYPE (TypeNo, TypeName) VALUES (1, '主餐'), (2, '飲料')",
        "INSERT INTO MENUITEM (TypeNo, ItemNo, ItemName, Price1, KPType, ItemType) VALUES " &
        "(1, 1, '牛排', 300, 'A', ''), (1, 2, '雞排', 200, 'B', NULL), (2, 1, '紅茶', 30, 'B', ''), " &
        "(2, 4, '小菜', 0.01, 'A', ''), (1, 3, '停售', 100, 'NI', ''), (2, 3, '套餐', 50, 'B', 'NI')",
        "INSERT INTO CODETBL VALUES ('KPTYPE', 'A', '熱炒')",
        "INSERT INTO PRODRPT VALUES ('2024-03-01', '牛排', 280, 2, 1, 1), ('2024-03-05', '牛排', 280, 1, 0, 2), " &
        "('2024-03-02', '雞排', 200, 0, 3, 0), ('2024-03-03', '紅茶', 30, 5, 2, 4), ('2024-03-06', '小菜', 5, 0, 4, 1), " &
        "('2024-03-04', '停售', 100, 9, 9, 9), ('2024-03-04', '套餐', 50, 9, 9, 9), ('2024-03-04', '舊菜', 10, 9, 9, 9), " &
        "('2024-04-01', '牛排', 280, 9, 9, 9), ('2024-02-29', '紅茶', 30, 9, 9, 9)",
        "INSERT INTO PRODI VALUES ('2024-03-02', '牛排', '4', '', 2, 560, '焦'), ('2024-03-09', '牛排', '4', '', 1, 280, ''), " &
        "('2024-03-03', '紅茶', '4', '', 3, 90, ''), ('2024-03-03', '紅茶', '1', '', 7, 210, ''), " &
        "('2024-03-04', '停售', '4', '', 1, 100, ''), ('2024-04-02', '牛排', '4', '', 5, 1400, ''), ('2024-03-05', '舊菜', '4', '', 1, 10, ''), " &
        "('2024-03-10', '牛排', '1', '轉入', 4, 0, '自A店'), ('2024-03-08', '牛排', '1', '轉出', 2, 0, '至B店'), " &
        "('2024-03-08', '紅茶', '1', '轉入', 6, 0, '自C店'), ('2024-03-11', '雞排', '1', '其他', 1, 0, ''), " &
        "('2024-04-03', '紅茶', '1', '轉出', 1, 0, '')"}

    Private Function Run(ByVal pick As Func(Of fmAP309, Button)) As Shown
        ResetDb(Menu)
        Dim f = StartWindow("2024/03/01", "2024/03/31")
        Try
            Return Preview(Click(pick(f)))
        Finally
            OnUI(Sub() f.Close())
        End Try
    End Function

    ' The rows of a report by menu type: the head, then per type its items and subtotal, then the total.
    Private Shared Function ByType(ByVal total As String, ParamArray lines() As String) As String()
        ' Both heads are expected at the top: the report's own head, then the one that opens the
        ' first category.
        Dim l As New List(Of String) From {"店名: 001", "期間: 2024/03/01-2024/03/31", "品  項#單價#數量#金額", "品項名稱#單價#數量#金額"}
        For i = 0 To lines.Length - 1
            l.Add(lines(i))
            ' A 類別 subtotal is followed by a fresh table head for the next category unless it is
            ' the last line.
            If lines(i).StartsWith("類別") AndAlso i < lines.Length - 1 Then l.Add("品項名稱#單價#數量#金額")
        Next
        l.Add(total)
        Return l.ToArray()
    End Function

    <Fact>
    Public Sub ProdIOlistListsTransfersByItem()
        ' Only PRODI lines marked 轉入 or 轉出 are listed, grouped by item and dated within it. 牛排's
        ' 03-08 line comes before its 03-10 line although it was inserted later. The blank, 其他 and
        ' April lines drop out.
        Dim p = Run(Function(f) f.cmdProdIOlist)
        Assert.Equal({"店名: 001", "期間: 2024/03/01-2024/03/31", "", "牛排#數量", "2024/03/08#轉出#至B店#2",
                      "2024/03/10#轉入#自A店#4", "", "紅茶#數量", "2024/03/08#轉入#自C店#6"}, p.Rows)
    End Sub

    <Fact>
    Public Sub ProdInByMenuTypeSumsInQtyAtMenuPrice()
        ' Quantities come from PRODRPT's first count column and are priced at Price1, not at the
        ' stored price: 牛排 2 + 1 = 3 at 300 gives 900. Items whose count is zero get no row.
        Dim p = Run(Function(f) f.cmdProdInByMenuType)
        Assert.Equal(ByType(" [轉入金額合計:1,050]", "牛排#300#3#900", "類別: 主餐#合計#3#900",
                            "紅茶#30#5#150", "類別: 飲料#合計#5#150", "舊菜#NA#9#0", "類別: (取消)#合計#9#0"), p.Rows)
    End Sub

    <Fact>
    Public Sub ProdOutByMenuTypeSumsOutQtyAtMenuPrice()
        ' This report uses the second count column: 雞排 3 × 200 = 600. 小菜's 0.01 price prints NA
        ' and adds 0, so the total is 300 + 600 + 60 = 960.
        Dim p = Run(Function(f) f.cmdProdOutByMenuType)
        Assert.Equal(ByType(" [轉出金額合計:960]", "牛排#300#1#300", "雞排#200#3#600", "類別: 主餐#合計#4#900",
                            "紅茶#30#2#60", "小菜#NA#4#0", "類別: 飲料#合計#6#60", "舊菜#NA#9#0", "類別: (取消)#合計#9#0"), p.Rows)
    End Sub

    <Fact>
    Public Sub SiaGiaByMenuTypeSumsSoldOutQty()
        ' This report uses the third count column: 牛排 1 + 2 = 3, 紅茶 4 and 小菜 1, for a total of 900
        ' + 120 = 1,020.
        Dim p = Run(Function(f) f.cmdSiaGiaByMenuType)
        Assert.Equal(ByType(" [下架金額合計:1,020]", "牛排#300#3#900", "類別: 主餐#合計#3#900",
                            "紅茶#30#4#120", "小菜#NA#1#0", "類別: 飲料#合計#5#120", "舊菜#NA#9#0", "類別: (取消)#合計#9#0"), p.Rows)
    End Sub

    <Fact>
    Public Sub SiaGiaByKPTypeSumsStoredPriceByKitchen()
        ' The stored PRODRPT price is summed here, grouped by the item's KPType. A is 牛排 280 × 3 +
        ' 小菜 5 × 1 = 845 and B is 紅茶 30 × 4 = 120, to which 雞排 adds 0. 舊菜, with no menu row, gives
        ' 10 × 9 = 90 under a blank code. B has no CODETBL name and prints as B廚房.
        Dim p = Run(Function(f) f.cmdSiaGiaByKPType)
        Assert.Contains("統計期間: 2024/03/01 至 2024/03/31", p.Doc)
        Assert.Contains("廚房部門" & vbTab & "代號" & vbTab & "下架金額" & vbCrLf & "熱炒" & vbTab & "A" & vbTab & "845" & vbCrLf &
                        "B廚房" & vbTab & "B" & vbTab & "120" & vbCrLf & "廚房" & vbTab & vbTab & "90" & vbCrLf &
                        "合計:" & vbTab & vbTab & "1,055" & vbCrLf, p.Doc)
    End Sub

    <Fact>
    Public Sub NoGoodByMenuTypeSumsWasteQty()
        ' Waste comes from PRODI lines of type 4 rather than from PRODRPT: 牛排 2 + 1 = 3 and 紅茶 3,
        ' priced at the menu price. 停售 and the April line drop out.
        Dim p = Run(Function(f) f.cmdNoGoodByMenuType)
        Assert.StartsWith("類別不良統計表", p.Doc)
        Assert.Equal(ByType(" [不良金額合計:990]", "牛排#300#3#900", "類別: 主餐#合計#3#900",
                            "紅茶#30#3#90", "類別: 飲料#合計#3#90", "舊菜#NA#1#0", "類別: (取消)#合計#1#0"), p.Rows)
    End Sub

    <Fact>
    Public Sub NoGoodByKPTypeSumsWasteAmtByKitchen()
        ' The stored PRODI amounts are summed instead: 560 + 280 = 840 under A, 90 under B and
        ' 舊菜's 10 under the blank code, 940 in all.
        Dim p = Run(Function(f) f.cmdNoGoodByKPType)
        Assert.Contains("統計期間: 2024/03/01 至 2024/03/31", p.Doc)
        Assert.Contains("廚房部門" & vbTab & "代號" & vbTab & "不良金額" & vbCrLf & "熱炒" & vbTab & "A" & vbTab & "840" & vbCrLf &
                        "B廚房" & vbTab & "B" & vbTab & "90" & vbCrLf & "廚房" & vbTab & vbTab & "10" & vbCrLf &
                        "合計:" & vbTab & vbTab & "940" & vbCrLf, p.Doc)
    End Sub

    <Fact>
    Public Sub ProdIOlistWithATextNotADateShowsTheError()
        ResetDb()
        ' With a start date that does not parse, each of these buttons shows one window whose
        ' first row begins with its handler's name.
        Dim f = StartWindow("abc", "2024/03/31")
        For Each b In {f.cmdProdIOlist, f.cmdProdInByMenuType, f.cmdFreeTypeByMenuType, f.cmdItemTimeRpt}
            Assert.StartsWith(b.Name & "_Click:", Assert.Single(Click(b)).Rows(0))
        Next
        OnUI(Sub() f.Close())
    End Sub
End Class
