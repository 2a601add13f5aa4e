''' <summary>A message (or a text file) shown to the user until OK is clicked.</summary>
Public Class frmMsg
    Inherits Form

    Friend ReadOnly txtMsg As New TextBox With {.Dock = DockStyle.Fill, .Multiline = True, .ReadOnly = True, .ScrollBars = ScrollBars.Both}
    Friend ReadOnly cmdOK As New Button With {.Dock = DockStyle.Bottom, .Text = "OK", .DialogResult = DialogResult.OK}

    Public Sub New()
        Size = New Size(600, 300)
        StartPosition = FormStartPosition.CenterParent
        Controls.Add(txtMsg)
        Controls.Add(cmdOK)
        AcceptButton = cmdOK
    End Sub

    ''' <summary>Shows the text modally under the title; the flag changes nothing.</summary>
    Public Sub ShowMsg(ByVal psMsg As String, ByVal psTitle As String, ByVal pbFlag As Boolean)
        txtMsg.Text = psMsg
        Text = psTitle
        ShowDialog()
    End Sub
End Class
