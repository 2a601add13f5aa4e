' Shifts the form's begin and end date boxes forward one calendar month when the right button is
' clicked.
Imports VB = Microsoft.VisualBasic
Partial Public Class fmAP309
    Inherits System.Windows.Forms.Form

    Private Sub cmdRight_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdRight.Click
        On Error GoTo bError
        Dim strDate As String
        ' Appending day 01 makes the month shift start from a month's first day.
        Dim strDateTmp As String = LeftFS(txtDateB.Text, 8) & "01"

        strDate = DateAdd("m", 1, strDateTmp)   'begin date
        txtDateB.Text = FormatFS(strDate, gCalendar)
        strDate = DateAdd("m", 1, strDate)
        ' Next month's first day minus one gives this month's last day, e.g. Feb 1 → Mar 1 → Feb
        ' 28 or 29.
        strDate = DateAdd("d", -1, strDate)     'End date
        txtDateE.Text = FormatFS(strDate, gCalendar)
        On Error Resume Next
        Exit Sub
bError:
        ErrorProc("cmdRight_Click")
        Resume Next
    End Sub

End Class
