<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Clinic_Billdetails
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents cbodr As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents btnTR As System.Windows.Forms.Button
    Friend WithEvents LblOldBalance As System.Windows.Forms.Label
    Friend WithEvents lblOBalance As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents PrnLaser As System.Windows.Forms.CheckBox
    Friend WithEvents tRate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblMail As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents ChkCbc As System.Windows.Forms.CheckBox
    Friend WithEvents btnEditCustomer As System.Windows.Forms.Button
    Friend WithEvents lblLoc As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Gtotal As System.Windows.Forms.TextBox
    Friend WithEvents tType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents txtAdv As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents lblIP As System.Windows.Forms.Label
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtIP As System.Windows.Forms.TextBox
    Friend WithEvents ChkType As System.Windows.Forms.CheckBox
    Friend WithEvents BtnBarcode As System.Windows.Forms.Button
    Friend WithEvents BtnReport As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnTRemove As System.Windows.Forms.Button
    Friend WithEvents TxtTests As System.Windows.Forms.TextBox
    Friend WithEvents txtNotes As System.Windows.Forms.TextBox
    Friend WithEvents PrintDocument3 As System.Drawing.Printing.PrintDocument
    Friend WithEvents tName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents tID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents lblNewBill As System.Windows.Forms.Label
    Friend WithEvents LblCustId As System.Windows.Forms.Label
    Friend WithEvents TESTID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SerialNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TEST As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents LblCid As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents LblAge As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents RATE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DgwTests As System.Windows.Forms.DataGridView
    Friend WithEvents LblPhone As System.Windows.Forms.Label
    Friend WithEvents LblName As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents mobile_num As System.Windows.Forms.Label
    Friend WithEvents LblDate As System.Windows.Forms.Label
    Friend WithEvents DgPAY As System.Windows.Forms.DataGridView
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BtnNext As System.Windows.Forms.Button
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TxtDiscount As System.Windows.Forms.TextBox
    Friend WithEvents TxtTotal As System.Windows.Forms.TextBox
    Friend WithEvents LblSample As System.Windows.Forms.Label
    Friend WithEvents TxtBalance As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TxtBill As System.Windows.Forms.TextBox
    Friend WithEvents BtnPre As System.Windows.Forms.Button
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents BtnSave As System.Windows.Forms.Button
    Friend WithEvents DGW1 As System.Windows.Forms.DataGridView
    Friend WithEvents PrintLaserBill As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintBillDoubleRate As System.Drawing.Printing.PrintDocument

End Class
