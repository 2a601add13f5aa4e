''' <summary>The return reports of pag4: returns are lines with a negative quantity.</summary>
Public Class ReturnTests
    ' Sales and returns on two days of March, a zero-priced return (小菜), one return in April.
    Private Const Rows As String =
        "INSERT INTO ORDERI (OrderDate, OrderTime, FileDate, ItemName, Price, Qty, Amt, Remark, OrderUserID, RefCheckNo, OrderPID, TblName, KPort) VALUES " &
        "('2024-03-01','12:00:00','2024-03-01 12:00','紅茶',50,2,100,'','A01','C1','T1','T1','')," &
        "('2024-03-01','12:05:00','2024-03-01 12:05','牛排',300,1,300,'','A01','C1','T1','T1','')," &
        "('2024-03-01','12:10:00','2024-03-01 12:10','紅茶',50,-2,-100,'太慢','A01','C1','T1','T1','')," &
        "('2024-03-01','12:40:00','2024-03-01 12:40','牛排',300,-1,-300,'太慢','A01','C1','T1','T1','')," &
        "('2024-03-02','19:00:00','2024-03-02 19:00','牛排',300,1,300,'','B02','C2','T2','T2','')," &
        "('2024-03-02','19:25:00','2024-03-02 19:25','小菜',0,-1,0,'送錯','B02','C2','T2','T2','')," &
        "('2024-03-02','19:50:00','2024-03-02 19:50','牛排',300,-1,-300,'做錯','B02','C2','T2','T2','補單')," &
        "('2024-04-01','12:00:00','2024-04-01 12:00','牛排',300,-1,-300,'太慢','A01','C9','T1','T1','')"

    ''' <summary>Clicks the button on the test rows for March and returns the preview's rows.</summary>
    Private Function Report(ByVal btn As Func(Of fmAP309, Button), Optional ByVal setup As Action(Of fmAP309) = Nothing,
                            Optional ByVal onShown As Func(Of Form, Boolean) = Nothing) As List(Of String)
        ' OCHECK supplies the 收款 times 13:00 and 20:00 that CheckReturn and ReturnList print.
        ResetDb(Rows, "INSERT INTO OCHECK (CheckNo, BillTime) VALUES ('C1','13:00'), ('C2','20:00')",
                "INSERT INTO MENUITEM (TypeNo, ItemNo, ItemName) VALUES (1,1,'牛排'), (1,2,'紅茶'), (1,3,'小菜')")
        Dim f = StartWindow("2024/03/01", "2024/03/31")
        If setup IsNot Nothing Then OnUI(Sub() setup(f))
        Dim shown = Click(btn(f), onShown)
        OnUI(Sub() f.Close())
        ' The fmMenuDisp picker is left out, so exactly one report window must remain.
        Return Assert.Single(shown.Where(Function(s) Not TypeOf s.Form Is fmMenuDisp)).Rows
    End Function

    <Fact>
    Public Sub ReturnRptUserIDSumsEachStaffMemberAndReason()
        ' A01's two 太慢 returns give -100 + -300 = -400, and its April return is excluded. The
        ' zero-amount 送錯 return of 小菜 adds no row.
        Assert.Equal({"點單人員退菜統計表", "統計期間: 2024/03/01 至 2024/03/31", "點單人員#類別#退單金額",
                      "A01#太慢#-400", "#合計#-400", "B02#做錯#-300", "#合計#-300", "合計:##-700"},
                     Report(Function(f) f.cmdReturnRptUserID))
    End Sub

    <Fact>
    Public Sub ItemReturnSplitsByDateStaffAndReason()
        ' Each percentage is an amount over -700: 400 / 700 = 57.14% and 300 / 700 = 42.86%.
        ' 2024-03-01 was a Friday, printed 五.
        Assert.Equal({"日期#星期#金額#百分比", "20240301#五#-400#57.14%", "20240302#六#-300#42.86%", "小計##-700#100%",
                      "收款人員#金額#百分比", "A01#-400#57.14%", "B02#-300#42.86%", "小計#-700#100%",
                      "退菜原因#金額#百分比", "做錯#-300#42.86%", "太慢#-400#57.14%", "小計#-700#100%"},
                     Report(Function(f) f.cmdItemReturn).Skip(3))
    End Sub

    <Fact>
    Public Sub ItemReturn2ColSumsEachItem()
        ' The zero-priced 小菜 return still counts here, with quantity -1 and amount 0.
        Assert.Equal({"品  項#數量#金額", "小菜#-1#0", "牛排#-2#-600", "紅茶#-2#-100"},
                     Report(Function(f) f.cmdItemReturn_2Col).Skip(2))
    End Sub

    <Fact>
    Public Sub ItemReturn3ListsPricedReturnsByDay()
        ' 小菜's zero-priced return is absent, and each day gets its own date line and head.
        Assert.Equal({"※日期:2024/03/01", "時間#項目#數#人員/原因", "12:10#紅茶#-2#A01/太慢", "12:40#牛排#-1#A01/太慢",
                      "※日期:2024/03/02", "時間#項目#數#人員/原因", "19:50#牛排#-1#B02/做錯"},
                     Report(Function(f) f.cmdItemReturn3).Skip(3))
    End Sub

    ''' <summary>
    ''' 牛排 came back 35 minutes after its 12:05 order and 50 minutes after its 19:00 order, both
    ''' past 30, so those pairs are listed under their bills. 紅茶's pair is not listed.
    ''' </summary>
    <Fact>
    Public Sub CheckReturnListsReturnsLaterThanTheMinutes()
        ' 紅茶 came back 10 minutes after it was ordered, under the 30 given; 小菜 has no order line.
        Assert.Equal({"#統計期間:#2024/03/01#至#2024/03/31", " 日期#帳單號#收款#桌次#項目名稱#時間#數量#金額#原因#點單人",
                      "2024/03/01#C1#13:00#T1#牛排#12:05#1#300##A01", "####牛排#12:40#-1#-300#太慢#A01",
                      "2024/03/02#C2#20:00#T2#小菜#19:25#-1#0#送錯#B02",
                      "####牛排#19:00#1#300##B02", "####牛排#19:50#-1#-300#做錯#B02"},
                     Report(Function(f) f.cmdCheckReturn, Sub(f) f.txtCheckTime.Text = "30"))
    End Sub

    ''' <summary>
    ''' No minute limit applies here, so C1 also lists 紅茶's order and its return 10 minutes later.
    ''' Lines are grouped by item within each bill.
    ''' </summary>
    <Fact>
    Public Sub ReturnListListsEveryReturnedItemWithItsOrder()
        ' The designer hides this button (Visible = False); the test shows it to reach the handler.
        Assert.Equal({"#統計期間:#2024/03/01#至#2024/03/31", " 日期#帳單號#收款#桌次#項目名稱#數量#金額#時間#原因#人員",
                      "2024/03/01#C1#13:00#T1#牛排#1#300#12:05##A01", "####牛排#-1#-300#12:40#太慢#A01",
                      "####紅茶#2#100#12:00##A01", "####紅茶#-2#-100#12:10#太慢#A01",
                      "2024/03/02#C2#20:00#T2#小菜#-1#0#19:25#送錯#B02",
                      "####牛排#1#300#19:00##B02", "####牛排#-1#-300#19:50#做錯#B02"},
                     Report(Function(f) f.cmdReturnList, Sub(f) f.cmdReturnList.Visible = True))
    End Sub

    <Fact>
    Public Sub PrintReturnSumsEachDay()
        ' In the day totals, 03-01 has -1 + -2 = -3 pieces and -400. 03-02 has -2 and -300, with
        ' the zero-priced 小菜 included in the count.
        Assert.Equal({"統計期間: 2024/03/01 至 2024/03/31", " 日期#項目名稱#數量#退菜金額",
                      "2024/03/01#牛排#-1#-300", "2024/03/01#紅茶#-2#-100", "#          合計:#-3#-400",
                      "2024/03/02#小菜#-1#0", "2024/03/02#牛排#-1#-300", "#          合計:#-2#-300"},
                     Report(Function(f) f.cmdPrintReturn))
    End Sub

    <Fact>
    Public Sub PrintReturn1ListsOnlyThePickedItem()
        ' Answers only the fmMenuDisp picker: it ticks the rows whose column 2 is 牛排, unticks the
        ' rest and closes with OK.
        Dim pick = Function(w As Form)
                       Dim m = TryCast(w, fmMenuDisp)
                       If m Is Nothing Then Return False
                       For r = 1 To m.fgList.Rows - 1
                           m.fgList.IsSelected(r) = (CStr(m.fgList(r, 2)) = "牛排")
                       Next
                       m.DialogResult = DialogResult.OK
                       Return True
                   End Function
        ' Only 牛排 returns remain. 說明 joins Remark and KPort as 做錯-補單, and the footer sums -2 and
        ' -600.
        Assert.Equal({"統計期間: 2024/03/01 至 2024/03/31", "營業日期#時間#桌號#項目名稱#數量#金額#退菜人#說明#單號",
                      "2024/03/01#12:40:00#T1#牛排#-1#-300#A01#太慢#C1",
                      "2024/03/02#19:50:00#T2#牛排#-1#-300#B02#做錯-補單#C2", "###合計:#-2#-600"},
                     Report(Function(f) f.cmdPrintReturn1, Sub(f) f.chkSelectFRitem.Checked = True, pick))
    End Sub

    <Fact>
    Public Sub MistakesShowTheirMessage()
        ResetDb("INSERT INTO ORDERI (OrderDate, ItemName, Price, Qty, Amt) VALUES ('2024-03-01','牛排',300,1,300)")
        ' The begin date is after the end date, so both handlers stop with 日期設定錯誤 and show
        ' nothing.
        Dim f = StartWindow("2024/03/31", "2024/03/01")
        For Each b In {f.cmdItemReturn, f.cmdItemReturn3}
            Assert.Empty(Click(b))
            Assert.Equal("日期設定錯誤", f.lblMsg.Text)
        Next
        ' With valid dates the only row is a sale, so there is no negative quantity to report.
        OnUI(Sub() f.txtDateB.Text = "2024/03/01")
        OnUI(Sub() f.txtDateE.Text = "2024/03/31")
        OnUI(Sub() f.cmdReturnList.Visible = True)
        For Each b In {f.cmdCheckReturn, f.cmdReturnList}
            ' The message is cleared before each click, so the text checked is the one this button
            ' set.
            OnUI(Sub() f.lblMsg.Text = "")
            Assert.Empty(Click(b))
            Assert.Equal("沒有退菜記錄", f.lblMsg.Text)
        Next
        OnUI(Sub() f.Close())
    End Sub
End Class
