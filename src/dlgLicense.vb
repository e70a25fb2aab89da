''' <summary>
''' Shows a license notice whose background image is chosen on load from mdiForm.Distributor, and OK
''' closes it with an OK result.
''' </summary>
Public Class dlgLicense
    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub Cancel_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Me.DialogResult = Windows.Forms.DialogResult.Cancel
        Me.Close()
    End Sub

    Private Sub dlgLicense_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
        ' Distributor values 1 and 3 each get their own notice image. Any other value leaves
        ' BackgroundImage as it was before load.
        If mdiForm.Distributor = 1 Then
            Me.BackgroundImage = My.Resources.licenceNotice_eng
        ElseIf mdiForm.Distributor = 3 Then
            Me.BackgroundImage = My.Resources.licenceNoticeDormeto
        End If
    End Sub
End Class
