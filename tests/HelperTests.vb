Imports System.Reflection
Imports C1.Win.C1FlexGrid.Classic

Public Class HelperTests
    <Fact>
    Public Sub FormatFSAndValFSReadValuesAndText()
        ' The amount format rounds: 1234567.4 gives 1,234,567, and the text "1,234.6" is read past
        ' its comma to give 1,235.
        Assert.Equal("1,234,567", FormatFS(1234567.4, gAmtFmt))
        Assert.Equal("1,235", FormatFS("1,234.6", gAmtFmt))
        Assert.Equal("2.3", FormatFS("2.26", "0.0"))
        Dim d As New Date(2024, 3, 5, 13, 7, 0)
        Assert.Equal("20240305", FormatFS(d, "yyyyMMdd"))
        Assert.Equal("13:07", FormatFS(d, "HH:mm"))
        ' An upper-case VB6 layout is accepted too, and a ROC year 113 becomes 2024, with month
        ' and day padded to two digits.
        Assert.Equal("20240305", FormatFS("2024/03/05", "YYYYMMDD"))
        Assert.Equal("2024/03/05", FormatFS("113/3/5", "YYYY/MM/DD"))
        Assert.Equal("03-05", FormatFS(d, "MM-DD"))
        ' A VB6 layout's hh is the hour of the day (an order time of 13:07 prints as 13:07).
        Assert.Equal("13:07", FormatFS("13:07:00", "hh:mm"))
        ' ValFS drops the thousands separator and spaces. Empty, Nothing and DBNull.Value all read
        ' as 0.
        Assert.Equal(1234.5, ValFS("1,234.5"))
        Assert.Equal(-2, ValFS(" -2 "))
        Assert.Equal(0, ValFS(""))
        Assert.Equal(0, ValFS(Nothing))
        Assert.Equal(0, ValFS(DBNull.Value))
        Assert.Equal(3.5, ValFS(3.5D))
        Assert.Equal(7, ValFS(7))
    End Sub

    <Fact>
    Public Sub CVDateAndQuotStr()
        ' 105 + 1911 = 2016.
        Assert.Equal(New Date(2016, 3, 8), CVDate("105/3/8"))
        Assert.Equal(New Date(2024, 3, 15), CVDate("2024/03/15"))
        ' Month 13 throws instead of rolling into the next year.
        Assert.ThrowsAny(Of Exception)(Function() CVDate("2024/13/45"))
        ' The inner quote is doubled. Sent through the database, the quoted text must come back
        ' unchanged.
        Assert.Equal("'O''Neil'", QuotStr("O'Neil", False))
        ResetDb()
        Assert.Equal("it's", goFC.Execute("SELECT " & QuotStr("it's") & " AS s")("s"))
    End Sub

    <Fact>
    Public Sub FGSetHeaderAndFGLoadFillTheGrid()
        ResetDb("INSERT INTO MENUTYPE (TypeNo, TypeName, Remark) VALUES (2, '飲料', NULL), (1, '主餐', 'x')")
        Dim fg = OnUI(Function()
                          Dim g As New C1FlexGridClassic
                          ' "|" separates the columns. A leading ^ centres the header cell and >
                          ' right-aligns it, and the marks are dropped from the caption.
                          FGSetHeader(g, "編號|^類別|>備註")
                          ' One row is added per record below the header, and the NULL remark
                          ' comes back as "".
                          FGLoad(g, "SELECT TypeNo, TypeName, Remark FROM MENUTYPE ORDER BY TypeNo")
                          Return g
                      End Function)
        Assert.Equal(3, fg.Cols)
        Assert.Equal({"編號", "類別", "備註"}, {fg(0, 0), fg(0, 1), fg(0, 2)})
        Assert.Equal(AlignmentSettings.flexAlignCenterCenter, fg.Cell(CellPropertySettings.flexcpAlignment, 0, 1))
        Assert.Equal(AlignmentSettings.flexAlignRightCenter, fg.Cell(CellPropertySettings.flexcpAlignment, 0, 2))
        Assert.Equal(3, fg.Rows)
        Assert.Equal({"1", "主餐", "x"}, {fg(1, 0), fg(1, 1), fg(1, 2)})
        Assert.Equal({"2", "飲料", ""}, {fg(2, 0), fg(2, 1), fg(2, 2)})
    End Sub

    ''' <summary>A mouse press on a grid row, with Ctrl held down (Mono's keyboard state) when asked.</summary>
    Private Sub MouseOnRow(ByVal fg As C1FlexGridClassic, ByVal row As Integer, Optional ByVal ctrl As Boolean = False)
        ' Reaches Mono's X11 keyboard state by reflection, since a direct OnMouseDown call
        ' bypasses the real keyboard.
        Dim kbd = Type.GetType("System.Windows.Forms.XplatUIX11, System.Windows.Forms").
            GetField("Keyboard", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
        Dim keys = CType(kbd.GetType().GetField("key_state_table", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(kbd), Byte())
        ' Every row is taken to share this height, so row * h + h \ 2 is the middle of the wanted
        ' row.
        Dim h = Math.Max(fg.RowHeightMin, fg.Font.Height + 6)
        Dim down = GetType(Control).GetMethod("OnMouseDown", BindingFlags.NonPublic Or BindingFlags.Instance)
        keys(&H11) = If(ctrl, CByte(&H80), CByte(0))
        Try
            down.Invoke(fg, {New MouseEventArgs(MouseButtons.Left, 1, 100, row * h + h \ 2, 0)})
        Finally
            ' Ctrl is released even if the press throws, so later presses are not read as
            ' Ctrl-held.
            keys(&H11) = 0
        End Try
    End Sub

    <Fact>
    Public Sub CategoriesAreSelectedWithTheMouse()
        ResetDb("INSERT INTO MENUTYPE (TypeNo, TypeName) VALUES (1, 'A'), (2, 'B'), (3, 'C')")
        Dim f = StartWindow()
        Dim sel = Function() OnUI(Function() String.Join("", Enumerable.Range(1, 3).Select(Function(r) If(f.fgType.IsSelected(r), "1", "0"))))
        ' A plain press selects only that row.
        OnUI(Sub() MouseOnRow(f.fgType, 2))
        Assert.Equal("010", sel())
        OnUI(Sub() MouseOnRow(f.fgType, 3))
        Assert.Equal("001", sel())
        ' Ctrl adds row 1 to the selection. Ctrl on the already selected row 3 then removes it,
        ' giving 100.
        OnUI(Sub() MouseOnRow(f.fgType, 1, True))
        Assert.Equal("101", sel())
        OnUI(Sub() MouseOnRow(f.fgType, 3, True))
        Assert.Equal("100", sel())
        OnUI(Sub() f.Close())
    End Sub
End Class
