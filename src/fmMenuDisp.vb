Imports C1.Win.C1FlexGrid.Classic

''' <summary>The menu-item picker: MENUITEM in fgList, the item name in column 2.</summary>
Public Class fmMenuDisp
    Inherits Form

    Public ReadOnly fgList As New C1FlexGridClassic With {.Dock = DockStyle.Fill, .FixedCols = 0,
        .SelectionMode = SelModeSettings.flexSelectionListBox}
    Friend ReadOnly cmdOK As New Button With {.Dock = DockStyle.Bottom, .Text = "OK", .DialogResult = DialogResult.OK}

    Public Sub New()
        Size = New Size(500, 600)
        StartPosition = FormStartPosition.CenterParent
        Text = _T("選擇品項")
        Controls.Add(fgList)
        Controls.Add(cmdOK)
    End Sub

    ''' <summary>Shows the menu modally; True when the user confirms. The picked rows are IsSelected.</summary>
    Public Function SelectItem() As Boolean
        FGSetHeader(fgList, _T("類別|項號|品項名稱|單價"))
        fgList.Rows = 1
        FGLoad(fgList, "SELECT TypeNo, ItemNo, ItemName, Price1 FROM MENUITEM ORDER BY TypeNo, ItemNo")
        fgList.AutoSize(0, fgList.Cols - 1)
        ' Mono keeps the last answer of this shared window: closed unconfirmed, it would still be OK.
        DialogResult = DialogResult.None
        Return ShowDialog() = DialogResult.OK
    End Function
End Class
