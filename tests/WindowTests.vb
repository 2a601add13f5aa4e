Imports System.IO

Public Class WindowTests
    <Fact>
    Public Sub StartShowsThisMonthAndTheCategories()
        ResetDb("INSERT INTO MENUTYPE (TypeNo, TypeName) VALUES (2, '飲料'), (1, '主餐')")
        Dim f = StartWindow()
        Dim first = New Date(Today.Year, Today.Month, 1)
        Assert.Equal(first.ToString("yyyy/MM/dd"), f.txtDateB.Text)
        Assert.Equal(first.AddMonths(1).AddDays(-1).ToString("yyyy/MM/dd"), f.txtDateE.Text)
        Assert.Equal(3, f.fgType.Rows)
        Assert.Equal("主餐", f.fgType(1, 2))
        Assert.Equal("飲料", f.fgType(2, 2))
        OnUI(Sub() f.Close())
    End Sub
End Class
