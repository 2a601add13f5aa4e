''' <summary>A calendar to pick a date from.</summary>
Public Class frmDate
    Inherits Form

    Friend ReadOnly calDate As New MonthCalendar With {.Dock = DockStyle.Top, .MaxSelectionCount = 1}
    Friend ReadOnly cmdOK As New Button With {.Text = "OK", .DialogResult = DialogResult.OK, .Location = New Point(10, 175)}
    Friend ReadOnly cmdCancel As New Button With {.Text = _T("取消"), .DialogResult = DialogResult.Cancel, .Location = New Point(100, 175)}

    ''' <summary>The chosen date in the calendar layout.</summary>
    Public DatePicked As String = ""

    Public Sub New()
        ClientSize = New Size(240, 210)
        StartPosition = FormStartPosition.CenterParent
        Controls.AddRange(New Control() {calDate, cmdOK, cmdCancel})
        AcceptButton = cmdOK
        CancelButton = cmdCancel
    End Sub

    ''' <summary>Shows the calendar (at psDate when given); True with DatePicked when a date is chosen.</summary>
    Public Function PickDate(ByVal psDate As String, ByVal psTitle As String) As Boolean
        calDate.SetDate(If(psDate = "", Today, CVDate(psDate)))
        Text = psTitle
        ' Mono's ShowDialog keeps the last result: closing the window after an earlier pick gave OK.
        DialogResult = DialogResult.None
        If ShowDialog() <> DialogResult.OK Then Return False
        DatePicked = FormatFS(calDate.SelectionStart, gCalendar)
        Return True
    End Function
End Class
