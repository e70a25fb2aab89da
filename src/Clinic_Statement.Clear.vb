' Resets the statement form's search inputs and results when the clear button is clicked, leaving
' both dates on today and the grid empty.
Partial Public Class Clinic_Statement
    Inherits System.Windows.Forms.Form

    Private Sub btnclear_Click(sender As System.Object, e As System.EventArgs) Handles btnclear.Click

        ' This removes the party entries themselves, not just the typed text, so the list stays
        ' empty until something fills it again.
        cboParty.Items.Clear()
        cboParty.Text = ""
        cboType.Text = ""
        DtpToDate.Value = Date.Today
        DtpFromDate.Value = Date.Today
        DataGridView1.Rows.Clear()

    End Sub

    Private Sub TxtOpBalance_TextChanged(sender As System.Object, e As System.EventArgs) Handles TxtOpBalance.TextChanged

    End Sub
End Class
