''' <summary>
''' Collects notes text. OK copies the text box into FrmSettings.RNotes and returns OK, while Cancel
''' returns Cancel and leaves RNotes unchanged.
''' </summary>
Public Class DlgNotes

    Private Sub btnOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOK.Click
        FrmSettings.RNotes = txtNotes.Text
        ' A ShowDialog caller reads this result to tell OK from Cancel.
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Cancel_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub DlgNotes_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub
End Class
