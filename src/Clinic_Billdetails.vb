' Holds the state shared by the rest of this billing class: two MySQL connections built from the
' server address and port held on mdiform, query and reader slots, flags that track edits to
' tests, discounts and payments, and report fonts all sized from one base value.
Imports MySql.Data.MySqlClient
Imports Spire.Barcode
Imports System.IO
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Fonts
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports OfficeOpenXml
Partial Public Class Clinic_Billdetails

    Dim Query As String
    Dim cn As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD;database=Obratec")
    ''' <summary>
    ''' Both connections use the same settings, so a reader can stay open on cn while a second query
    ''' runs on cn1; a MySQL connection allows only one open reader at a time.
    ''' </summary>
    Dim cn1 As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD;database=Obratec")
    Dim read As MySqlDataReader
    Dim raw() As String
    Dim Query1 As String
    Dim read1 As MySqlDataReader
    Dim TestChanged As Boolean = False
    Dim DiscountChanged As Boolean = False
    Dim PaymentChanged As Boolean = False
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
    Private xPrinterName As String = ""
    Private xFileName As String = ""
    Dim tMargin As Integer = 20
    Dim BMargin As Integer = 50
    Dim FontName As String = mdiform.rptFontname
    Dim HFontName As String = "Bauhaus Hv BT"
    ''' <summary>
    ''' Every font below is sized from this value: at 10, the heading fonts are 16 point, the small
    ''' fonts 8 point and body text 10 point.
    ''' </summary>
    Dim FontSize As Integer = 10
    Dim NFont As New Font(HFontName, FontSize + 6, FontStyle.Bold)
    Dim sbFont As New Font(FontName, FontSize - 2, FontStyle.Bold)
    Dim pFont As New Font(FontName, FontSize)
    Dim hFont As New Font(FontName, FontSize + 6, FontStyle.Bold)
    Dim sFont As New Font(FontName, FontSize - 2)
    Dim suFont As New Font(FontName, FontSize - 2, FontStyle.Bold)
    Dim bFont As New Font(FontName, FontSize, FontStyle.Bold)
    Dim uFont As New Font(FontName, FontSize, FontStyle.Underline)
    Dim StartTest As Integer
    Dim RepTest As Integer
    Private Header As IO.MemoryStream
    Private Footer As IO.MemoryStream

    ''' <summary>
    ''' Field initialisers above run before this call.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

 End Class
