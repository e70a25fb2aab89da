' Declares the controls and form-level state of a booking form that links a patient, a doctor and
' a visit date, with three MySQL connections, fonts for three print documents, and the usual
' designer constructor and Dispose. All fields below are set up when the form is constructed,
' before the constructor body runs InitializeComponent. Handlers, queries and print routines that
' use them live in other parts of this partial class.
Imports MySql.Data.MySqlClient
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmDrBooking
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets handlers in the rest of the partial class attach to these controls with
    ''' Handles clauses.
    ''' </summary>
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents customer_id As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents CusID As System.Windows.Forms.TextBox
    Friend WithEvents CusName As System.Windows.Forms.TextBox
    Friend WithEvents CboDr As System.Windows.Forms.ComboBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents lblVdays As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnBook As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents dtVDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents DGW1 As System.Windows.Forms.DataGridView
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents lblDID As System.Windows.Forms.Label
    Friend WithEvents chkDate As System.Windows.Forms.CheckBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents txtTel As System.Windows.Forms.TextBox
    Friend WithEvents lblBookingID As System.Windows.Forms.Label
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents BtnPrint As System.Windows.Forms.Button
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents chkMonth As System.Windows.Forms.CheckBox
    Friend WithEvents dtpMonth As System.Windows.Forms.DateTimePicker
    Friend WithEvents BtnQuote As System.Windows.Forms.Button
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents Panel4 As System.Windows.Forms.Panel
    Friend WithEvents lblTotal As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblFeeStatus As System.Windows.Forms.Label
    Friend WithEvents LblRoom As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblInterval As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents txtfee As System.Windows.Forms.TextBox
    Friend WithEvents chkStatus As System.Windows.Forms.CheckBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnBilling As System.Windows.Forms.Button
    ''' <summary>
    ''' Grid columns are held as named fields so code can reach a column directly instead of by
    ''' index or header text.
    ''' </summary>
    Friend WithEvents Token As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cTime As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Fees As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Status As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents chkToken As System.Windows.Forms.CheckBox
    Friend WithEvents chk10Days As System.Windows.Forms.CheckBox
    Friend WithEvents btnToken As System.Windows.Forms.Button
    Friend WithEvents PrintDocument3 As System.Drawing.Printing.PrintDocument
    Friend WithEvents lblDept As System.Windows.Forms.Label
    Friend WithEvents lblDegree As System.Windows.Forms.Label
    Friend WithEvents lblRegNo As System.Windows.Forms.Label
    Friend WithEvents chkblank As System.Windows.Forms.CheckBox
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    ''' <summary>
    ''' A second set of grid columns for patient rows (ID, name, mobile, email, location), separate
    ''' from the Token to Status set above.
    ''' </summary>
    Friend WithEvents cID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cMobile As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cEmail As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cLocation As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnAddpatient As System.Windows.Forms.Button
    Friend WithEvents BtnClear As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtTocken As System.Windows.Forms.TextBox
    Friend WithEvents BtnRefres As Button

    Dim KeySender As TextBox
    Dim NextKey As TextBox
    Dim raw() As String
    Dim Query As String
    Dim Query1 As String
    Dim Query2 As String
    ''' <summary>
    ''' The server address and port are read from mdiform once, when this form is created, so later
    ''' changes there do not reach an open form. A MySqlConnection allows only one open data reader
    ''' at a time, and three separate connections let up to three readers stay open together.
    ''' </summary>
    Dim cn As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD;database=Labsoft")
    Dim cn1 As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD;database=Labsoft")
    Dim cn2 As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD;database=Labsoft")
    Private read As MySqlDataReader
    Private read1 As MySqlDataReader
    Private read2 As MySqlDataReader
    ''' <summary>
    ''' Public so code outside the form can set or read the selected patient ID.
    ''' </summary>
    Public CustID As String
    'declare variable to keep print font and top margine
    Dim tMargin = mdiform.TopMargin  'default set to mdi form
    Dim BMargin = mdiform.BottomMargin  'default set to mdi form
    Dim FontName As String = mdiform.rptFontname 'Set the font name
    Dim HFontName As String = mdiform.rptFontname 'Set the font name
    ''' <summary>
    ''' The prescription font is fixed at Times New Roman 18 and ignores the report font setting.
    ''' </summary>
    Dim RXFontName As String = "Times New Roman"
    Dim RXFont As New Font(RXFontName, 18)
    ''' <summary>
    ''' Every font below is sized from this base when the form is built, so with 10 NFont is 28
    ''' bold, tFont 20 bold, hFont 16 bold, pFont 10, bFont 10 bold, uFont 10 underlined, sFont 8
    ''' and suFont 8 bold. Changing FontSize later does not resize fonts that already exist.
    ''' </summary>
    Dim FontSize As Integer = 10 'Set the size of the font
    ''' <summary>
    ''' HFontName starts equal to FontName, so the large heading font uses the report font unless
    ''' HFontName is given a different value.
    ''' </summary>
    Dim NFont As New Font(HFontName, FontSize + 18, FontStyle.Bold)
    Dim pFont As New Font(FontName, FontSize)
    Dim hFont As New Font(FontName, FontSize + 6, FontStyle.Bold)
    Dim tFont As New Font(FontName, FontSize + 10, FontStyle.Bold)
    Dim sFont As New Font(FontName, FontSize - 2)
    Dim suFont As New Font(FontName, FontSize - 2, FontStyle.Bold)
    Dim bFont As New Font(FontName, FontSize, FontStyle.Bold)
    Dim uFont As New Font(FontName, FontSize, FontStyle.Underline)
    ''' <summary>
    ''' Both streams are Nothing until assigned elsewhere.
    ''' </summary>
    Dim Header, Footer As System.IO.MemoryStream
    Dim CustAge As String 'Consist Pat Age
    Dim CusGender As String 'Consist Pat gender
    Dim RegDate As String 'Consist registration date

    ''' <summary>
    ''' PageNumber and the counter x hold state across print pages, so they must be reset before a
    ''' new print run.
    ''' </summary>
    Dim PageNumber As Integer 'New page number
    Dim x As Integer = 0 'default counter
    Dim ShowHead As Boolean = True
    Dim AFont As New Font(FontName, FontSize + 4)

    ''' <summary>
    ''' Starts False.
    ''' </summary>
    Dim Loaded As Boolean

    ''' <summary>
    ''' Field initializers, including the connections and fonts, have already run when this body
    ''' begins, so InitializeComponent and any later code can use them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes the base Dispose run even if disposing the component container throws.
        Try
            ' components stays Nothing when the designer added no components. When disposing is
            ' False the call comes from the finalizer, so managed objects are left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
