' Declares the billing form's state: on-screen controls, two MySQL connections with their query
' and reader fields, flags that track what the user changed on the bill, and the settings used to
' draw printed pages. Every field initializer runs in textual order when an instance is created,
' before the constructor body. So the connection strings and fonts are fixed from mdiform's values
' at that moment. The constructor then builds the controls. Dispose releases the component
' container before handing off to the base form.
Imports MySql.Data.MySqlClient
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports System.IO.Ports
Imports System.IO

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmBill
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' Declaring the controls WithEvents keeps any handler written with a Handles clause attached
    ''' even when InitializeComponent assigns or replaces the field.
    ''' </summary>
    Friend WithEvents BtnPre As System.Windows.Forms.Button
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents BtnSave As System.Windows.Forms.Button
    Friend WithEvents DGW1 As System.Windows.Forms.DataGridView
    Friend WithEvents TxtBill As System.Windows.Forms.TextBox
    Friend WithEvents LblSample As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TxtTotal As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TxtDiscount As System.Windows.Forms.TextBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents TxtBalance As System.Windows.Forms.TextBox
    Friend WithEvents BtnNext As System.Windows.Forms.Button
    Friend WithEvents DgPAY As System.Windows.Forms.DataGridView
    Friend WithEvents LblDate As System.Windows.Forms.Label
    Friend WithEvents LblCid As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents LblAge As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents LblPhone As System.Windows.Forms.Label
    Friend WithEvents LblName As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents mobile_num As System.Windows.Forms.Label
    Friend WithEvents LblCustId As System.Windows.Forms.Label
    Friend WithEvents lblNewBill As System.Windows.Forms.Label
    Friend WithEvents DgwTests As System.Windows.Forms.DataGridView
    Friend WithEvents TxtTests As System.Windows.Forms.TextBox
    Friend WithEvents btnTRemove As System.Windows.Forms.Button
    Friend WithEvents tID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tRate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tType As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblPassword As System.Windows.Forms.Label
    Friend WithEvents txtIP As System.Windows.Forms.TextBox
    Friend WithEvents ChkType As System.Windows.Forms.CheckBox
    Friend WithEvents BtnBarcode As System.Windows.Forms.Button
    Friend WithEvents BtnReport As System.Windows.Forms.Button
    Friend WithEvents lblIP As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Gtotal As System.Windows.Forms.TextBox
    Friend WithEvents txtAdv As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblLoc As System.Windows.Forms.Label
    Friend WithEvents btnEditCustomer As System.Windows.Forms.Button
    Friend WithEvents ChkCbc As CheckBox
    Friend WithEvents lblMail As Label
    Friend WithEvents Label11 As Label
    Friend WithEvents PrnLaser As CheckBox
    Friend WithEvents Label12 As Label
    Friend WithEvents txtNotes As TextBox
    Friend WithEvents LblOldBalance As Label
    Friend WithEvents lblOBalance As Label
    ''' <summary>
    ''' Six PrintDocument fields are declared across this list, one per printed layout. Each raises
    ''' its own PrintPage event, so each layout can have its own drawing handler.
    ''' </summary>
    Friend WithEvents PrintTR As System.Drawing.Printing.PrintDocument
    Friend WithEvents btnTR As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents cbodr As TextBox
    Friend WithEvents PrintThermalBill As Printing.PrintDocument
    Friend WithEvents PrintTrThermal As Printing.PrintDocument
    Friend WithEvents PrintLaserBill As Printing.PrintDocument
    Friend WithEvents btnExportPDF As Button
    Friend WithEvents PrintDialog1 As PrintDialog
    Friend WithEvents Column1 As DataGridViewTextBoxColumn
    Friend WithEvents Column2 As DataGridViewTextBoxColumn
    Friend WithEvents Column3 As DataGridViewTextBoxColumn
    ''' <summary>
    ''' Bcc1 comes from the Spire.Barcode library, so using this form requires that assembly at run
    ''' time.
    ''' </summary>
    Friend WithEvents Bcc1 As Spire.Barcode.Forms.BarCodeControl
    Friend WithEvents PrintBar As Printing.PrintDocument
    Friend WithEvents tMRate As TextBox
    Friend WithEvents TESTID As DataGridViewTextBoxColumn
    Friend WithEvents SerialNo As DataGridViewTextBoxColumn
    Friend WithEvents TEST As DataGridViewTextBoxColumn
    Friend WithEvents RATE As DataGridViewTextBoxColumn
    Friend WithEvents Column4 As DataGridViewTextBoxColumn
    Friend WithEvents PrintBillDoubleRate As Printing.PrintDocument

    Dim Query As String
    ''' <summary>
    ''' The address and port are read from mdiform only once, when the instance is built. They must
    ''' already be set before a FrmBill is created, and changing them later has no effect on this
    ''' form's connections. A second connection is needed whenever a second data reader must stay
    ''' open alongside the first, because a MySqlConnection carries only one open reader at a time.
    ''' </summary>
    Dim cn As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD")
    Dim cn1 As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD")
    Dim read As MySqlDataReader
    Dim raw() As String
    Dim Query1 As String
    Dim read1 As MySqlDataReader
    ''' <summary>
    ''' These three flags start False for each new form instance. A bill form opened fresh therefore
    ''' begins with nothing marked as changed.
    ''' </summary>
    Dim TestChanged As Boolean = False
    Dim DiscountChanged As Boolean = False
    Dim PaymentChanged As Boolean = False
    ''' <summary>
    ''' These three fields are public, unlike the rest, so code outside this class can read or set
    ''' them on a form instance.
    ''' </summary>
    Public newBill As Boolean = False
    Public ActBillNumber As String
    Public NewBillNo As String
    Dim TOrder As Integer
    Dim IsFemale As Boolean
    Dim IsChild As Boolean
    Dim TestsToRequest As String
    Dim CancelledBill As Boolean
    Dim CameFromUP As Boolean = False
    Dim TBigTests As Integer


#Region "Printer Code"
    ''' <summary>
    ''' Both names start empty rather than Nothing, so string comparisons or concatenations on them
    ''' before assignment do not meet a null.
    ''' </summary>
    Dim xPrinterName As String = ""
    Dim xFileName As String = ""
    Dim Header As MemoryStream
    Dim Footer As MemoryStream
    Dim tMargin As Integer = 20            'Top Margin
    Dim BMargin As Integer = 0
    ''' <summary>
    ''' FontName and FontSize must stay declared above the Font fields. Initializers run top to
    ''' bottom, so moving them lower would build the fonts from unset values.
    ''' </summary>
    Dim FontName As String = mdiform.rptFontname
    Dim HFontName As String = "Bauhaus Hv BT"
    Dim FontSize As Integer = 10

    ''' <summary>
    ''' With FontSize at 10 and the default point unit, NFont and hFont come out at 16 pt bold, with
    ''' NFont using HFontName. sbFont and suFont are 8 pt bold, and sFont is 8 pt regular. pFont,
    ''' bFont and uFont are 10 pt, in regular, bold and underline.
    ''' </summary>
    Dim NFont As New Font(HFontName, FontSize + 6, FontStyle.Bold)
    Dim sbFont As New Font(FontName, FontSize - 2, FontStyle.Bold)
    Dim pFont As New Font(FontName, FontSize, FontStyle.Regular)
    Dim hFont As New Font(FontName, FontSize + 6, FontStyle.Bold)
    Dim sFont As New Font(FontName, FontSize - 2, FontStyle.Regular)
    Dim suFont As New Font(FontName, FontSize - 2, FontStyle.Bold)
    Dim bFont As New Font(FontName, FontSize, FontStyle.Bold)
    Dim uFont As New Font(FontName, FontSize, FontStyle.Underline)

    Dim StartTest As Integer
    Dim RepTest As Integer

#End Region

    ''' <summary>
    ''' By the time InitializeComponent runs here, every field initializer above has already
    ''' completed. That includes the connections and fonts.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if releasing the components
        ' throws. The check for Nothing covers a form whose container was never created.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
