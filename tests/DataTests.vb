Imports System.IO
Imports System.Text

Public Class DataTests
    ''' <summary>
    ''' Five ORDERI rows over two type numbers. The 2024-02-29 row is one the queries exclude.
    ''' 'A""B' stores an item name that holds a quote, for the writers' quoting.
    ''' </summary>
    Private Const Rows3 As String = "INSERT INTO ORDERI (OrderDate, TypeNo, ItemName, Qty, Amt, Remark) VALUES " &
        "('2024-02-29', 1, '麵', 1, 50, 'a'), ('2024-03-01', 1, '飯', 2, 100, NULL), ('2024-03-31', 1, '湯', 3, 150, NULL), " &
        "('2024-03-31', 2, 'A""B', 4, 80, NULL), ('2024-04-01', 2, '茶', 5, 60, 'b')"

    <Fact>
    Public Sub ExecuteGroupsCountsAndFails()
        ResetDb(Rows3)
        ' Without the 02-29 row, type 1 gives 2+3 = 5 and 100+150 = 250, and its remarks are only
        ' NULL, read back as empty. Type 2 gives 4+5 = 9, 80+60 = 140 and remark b.
        Dim rs As FitsRS = goFC.Execute("SELECT TypeNo, SUM(Qty) AS SumQty, SUM(Amt) AS SumAmt, MAX(Remark) AS MaxRemark FROM ORDERI " &
                              "WHERE OrderDate <> '2024-02-29' GROUP BY TypeNo ORDER BY TypeNo")
        Dim got As New List(Of String)
        Do Until rs.EOF
            ' Fields are read by index, by name in other letter cases and through FIELDS, so name
            ' lookup has to ignore case.
            got.Add(rs(0) & "|" & rs("SumQty") & "|" & rs("SUMAMT") & "|" & rs.FIELDS("MaxRemark"))
            rs.MoveNext()
        Loop
        Assert.Equal({"1|5|250|", "2|9|140|b"}, got)
        Dim n As Integer
        ' n receives the affected row count: all three type 1 rows, the 02-29 one included.
        goFC.Execute("UPDATE ORDERI SET Remark = 'x' WHERE TypeNo = 1", n)
        Assert.Equal(3, n)
        Assert.ThrowsAny(Of Exception)(Sub() goFC.Execute("SELECT NoSuchColumn FROM ORDERI"))
        Assert.Equal("5", goFC.Execute("SELECT COUNT(*) FROM ORDERI")(0))
    End Sub

    <Fact>
    Public Sub QuotDateTakesBothEndsAndCodesAreLookedUp()
        ResetDb(Rows3, "INSERT INTO CODETBL (CodeType, CodeNo, Dscp) VALUES ('KPTYPE', '1', '熱炒'), ('FREETYPE', '2', '招待')")
        ' The upper bound uses a ROC year, 113 + 1911 = 2024. Both bounds land in March 2024, and
        ' the inclusive range keeps both 03-31 rows.
        Dim rs = goFC.Execute("SELECT OrderDate FROM ORDERI WHERE OrderDate >= " & goFC.QuotDate("2024/03/01") &
                              " AND OrderDate <= " & goFC.QuotDate("113/3/31") & " ORDER BY OrderDate")
        Dim got As New List(Of String)
        Do Until rs.EOF
            got.Add(rs("orderdate"))
            rs.MoveNext()
        Loop
        Assert.Equal({"2024/03/01", "2024/03/31", "2024/03/31"}, got)
        Dim d As Object = ""
        ' A numeric code number matches the stored text '1', and d is filled by reference. Code
        ' type and number must match together, so KPTYPE 2 and FREETYPE 1 both fail.
        Assert.True(GetCodeDscp("KPTYPE", 1, d))
        Assert.Equal("熱炒", d)
        Assert.False(GetCodeDscp("KPTYPE", "2", d))
        Assert.False(GetCodeDscp("FREETYPE", "1", d))
    End Sub

    <Fact>
    Public Sub WritersWriteTheRowsAsAsked()
        ResetDb(Rows3)
        Dim rs As IRecordSetBase = goFC.Execute("SELECT ItemName, Qty, Remark FROM ORDERI WHERE TypeNo = 2 ORDER BY Qty")
        Dim f = Path.Combine(Path.GetTempPath(), "ap309-data-w.txt")
        ' The first call writes the title, then lower-case quoted column names, then quoted cells
        ' with the inner quote doubled. The second call's lines follow it in the same file,
        ' unquoted, with ';' between cells.
        Assert.True(rs.WriteToFile(f, "ORDERI"))
        Assert.True(rs.WriteToFile(f, "", True, False, ";"))
        Assert.Equal({"ORDERI", """itemname"",""qty"",""remark""", """A""""B"",""4"",""""", """茶"",""5"",""b""", "A""B;4;", "茶;5;b"},
                     File.ReadAllLines(f))
        Assert.True(rs.WriteToFile(f, Encoding.Unicode, "T", False, False, vbTab))
        ' Encoding.Unicode starts the file with the UTF-16 little-endian byte order mark, FF FE.
        ' Only four lines follow, so this call replaced the earlier content.
        Assert.Equal(&HFF, File.ReadAllBytes(f)(0))
        Assert.Equal({"T", "itemname" & vbTab & "qty" & vbTab & "remark", "A""B" & vbTab & "4" & vbTab, "茶" & vbTab & "5" & vbTab & "b"},
                     File.ReadAllLines(f, Encoding.Unicode))
        Assert.True(rs.WriteToCSV(f))
        Assert.True(rs.WriteToCSV(f, "", True))
        Assert.Equal(4, File.ReadAllLines(f).Length)
        Assert.Equal("""A""""B"",""4"",""""", File.ReadAllLines(f)(2))
        ' Writing a file leaves the current row where it was.
        rs.MoveNext()
        ' The row after MoveNext is 茶, which shows the writers put the current row back where it
        ' was.
        Assert.Equal("茶|5|b", rs.WriteToLine(False, "|"))
        Assert.Equal("""茶"",""5"",""b""", rs.WriteToLine())
        ' A folder that does not exist makes the writer return False rather than throw.
        Assert.False(rs.WriteToFile(Path.Combine(Path.GetTempPath(), "no-such-dir", "x.txt")))
    End Sub

    <Fact>
    Public Sub FailingReportEndsInErrorProc()
        ResetDb("DROP TABLE ORDERI")
        Dim f = StartWindow("2024/03/01", "2024/03/31")
        ' The log may already hold lines from other tests, so only the line this click adds is
        ' counted.
        Dim before = If(File.Exists(gERRFile), File.ReadAllLines(gERRFile).Length, 0)
        Dim shown = Click(f.cmdCheckReturn)
        OnUI(Sub() f.Close())
        Dim msg = Assert.Single(shown.Where(Function(s) TypeOf s.Form Is frmMsg)).Rows(0)
        Assert.Contains("cmdCheckReturn_Click", msg)
        Assert.Contains("orderi", msg)
        Dim lines = File.ReadAllLines(gERRFile)
        Assert.Equal(before + 1, lines.Length)
        Assert.Contains("cmdCheckReturn_Click", lines.Last())
    End Sub
End Class
