<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class customer1
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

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

    Friend WithEvents CusName As System.Windows.Forms.TextBox
    Friend WithEvents CusAge As System.Windows.Forms.TextBox
    Friend WithEvents CusEmail As System.Windows.Forms.TextBox
    Friend WithEvents CusMob As System.Windows.Forms.TextBox
    Friend WithEvents CusID As System.Windows.Forms.TextBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents mobile_num As System.Windows.Forms.Label
    Friend WithEvents BtnSave As System.Windows.Forms.Button
    Friend WithEvents customer_id As System.Windows.Forms.Label
    Friend WithEvents GrpHistory As System.Windows.Forms.GroupBox
    Friend WithEvents GrdHistory As System.Windows.Forms.DataGridView
    Friend WithEvents CusTitle As System.Windows.Forms.ComboBox
    Friend WithEvents Passwd As System.Windows.Forms.TextBox

    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents CusMonth As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents female As System.Windows.Forms.RadioButton
    Friend WithEvents male As System.Windows.Forms.RadioButton
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents DGW1 As System.Windows.Forms.DataGridView
    Friend WithEvents btnSaveBill As System.Windows.Forms.Button
    Friend WithEvents TxtTotal As System.Windows.Forms.TextBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents TxtDiscount As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TxtBalance As System.Windows.Forms.TextBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents DgwTests As System.Windows.Forms.DataGridView
    Friend WithEvents tID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tRate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TxtTests As System.Windows.Forms.TextBox
    Friend WithEvents TxtBill As System.Windows.Forms.TextBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents txtAdv As System.Windows.Forms.TextBox
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents lblIP As System.Windows.Forms.Label
    Friend WithEvents txtIP As System.Windows.Forms.TextBox
    Friend WithEvents cBillNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cuDate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents GTotal As System.Windows.Forms.TextBox
    Friend WithEvents ChkPrint As System.Windows.Forms.CheckBox
    Friend WithEvents cID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cMobile As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cEmail As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cLocation As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents chkBill As System.Windows.Forms.CheckBox
    Friend WithEvents PrintLaserBill As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrnLaser As System.Windows.Forms.CheckBox
    Friend WithEvents PrintPresc As System.Drawing.Printing.PrintDocument
    Friend WithEvents pnlEdit As System.Windows.Forms.Panel
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents btnSaveCus As System.Windows.Forms.Button
    Friend WithEvents chkTestRequest As System.Windows.Forms.CheckBox
    Friend WithEvents PrintTR As System.Drawing.Printing.PrintDocument
    Friend WithEvents lblBillNo As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents cusAdd As System.Windows.Forms.TextBox
    Friend WithEvents cbodr As System.Windows.Forms.TextBox
    Friend WithEvents PrintThermalBill As System.Drawing.Printing.PrintDocument
    Friend WithEvents btnBooking As System.Windows.Forms.Button
    Friend WithEvents PrintTrThermal As System.Drawing.Printing.PrintDocument
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents txtCard As System.Windows.Forms.TextBox
    Friend WithEvents PrintBar As System.Drawing.Printing.PrintDocument
    Friend WithEvents tMRate As System.Windows.Forms.TextBox
    Friend WithEvents BtnPrescription As System.Windows.Forms.Button
    Friend WithEvents TESTID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SerialNo As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TEST As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RATE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrintBillDoubleRate As System.Drawing.Printing.PrintDocument

    Private raw As String()
    Private Query As String
    Private Query1 As String
    Private KeySender As System.Windows.Forms.TextBox
    Private NextKey As System.Windows.Forms.TextBox
    Private cn As New MySql.Data.MySqlClient.MySqlConnection("server=" & My.Forms.mdiform.IPAddress & ";Port=" & My.Forms.mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD")
    Private read As MySql.Data.MySqlClient.MySqlDataReader
    Private cn1 As New MySql.Data.MySqlClient.MySqlConnection("server=" & My.Forms.mdiform.IPAddress & ";Port=" & My.Forms.mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD")
    Private read1 As MySql.Data.MySqlClient.MySqlDataReader
    Public NewSample As String
    Public CustomerID As String
    Public PackageID As String
    Public ReportID As String
    Private TestsToRequest As String
    Private TestChanged As Boolean = False
    Private DiscountChanged As Boolean = False
    Private PaymentChanged As Boolean = False
    Public newBill As Boolean = False
    Public ActBillNumber As String
    Public NewBillNo As String
    Private TOrder As Integer
    Private IsFemale As Boolean
    Private IsChild As Boolean
    Private CustomerName As String
    Private CustomerEdit As Boolean = False
    Private CameFromUP As Boolean = False
    Private OldUser As Boolean
    Private DiscountReason As String = ""
    Private TBigTests As Integer
    Private xPrinterName As String = ""
    Private xFileName As String = ""
    Private Header As System.IO.MemoryStream
    Private Footer As System.IO.MemoryStream
    Private tMargin As Integer = 20
    Private BMargin As Integer = 0
    Private FontName As String = My.Forms.mdiform.rptFontname
    Private FontSize As Integer = 10
    Private HFontName As String = "Bauhaus Hv BT"
    Private NFont As New System.Drawing.Font(HFontName, FontSize + 6, System.Drawing.FontStyle.Bold)
    Private pFont As New System.Drawing.Font(FontName, FontSize)
    Private hFont As New System.Drawing.Font(FontName, FontSize + 6, System.Drawing.FontStyle.Bold)
    Private sFont As New System.Drawing.Font(FontName, FontSize - 2)
    Private suFont As New System.Drawing.Font(FontName, FontSize - 2, System.Drawing.FontStyle.Bold)
    Private bFont As New System.Drawing.Font(FontName, FontSize, System.Drawing.FontStyle.Bold)
    Private uFont As New System.Drawing.Font(FontName, FontSize, System.Drawing.FontStyle.Underline)
    Private StartTest As Integer
    Private RepTest As Integer
    Private sbFont As New System.Drawing.Font(FontName, FontSize - 2, System.Drawing.FontStyle.Bold)
End Class
