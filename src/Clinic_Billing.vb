' Partial Windows Forms class for a clinic billing screen. It declares the customer text boxes,
' the save and quote buttons, the print-option check boxes, the grid columns and several
' PrintDocument objects. It also holds per-form state: a MySQL connection, fields for the
' customer, bill and sample, flags that track edits to tests, discount and payment, and the fonts
' and margins used for drawing printed pages.
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Imports System.IO.Ports
Imports System.IO
Imports System.Data.OleDb
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Clinic_Billing
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The control fields below stay Nothing until something assigns them, so InitializeComponent
    ''' runs first, before any other code on the form can use them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form release its own resources even if disposing the
        ' component container throws.
        Try
            ' The container is released only on explicit disposal, when disposing is True, and
            ' only if one was created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents CusID As System.Windows.Forms.TextBox
    Friend WithEvents CusMob As System.Windows.Forms.TextBox
    Friend WithEvents CusEmail As System.Windows.Forms.TextBox
    Friend WithEvents CusAge As System.Windows.Forms.TextBox
    Friend WithEvents CusName As System.Windows.Forms.TextBox
    Friend WithEvents BtnSave As System.Windows.Forms.Button
    Friend WithEvents BtnQuote As System.Windows.Forms.Button
    Friend WithEvents PrnLaser As System.Windows.Forms.CheckBox
    Friend WithEvents chkBill As System.Windows.Forms.CheckBox
    Friend WithEvents cusAdd As System.Windows.Forms.TextBox
    Friend WithEvents cbodr As System.Windows.Forms.TextBox
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintDocument4 As System.Drawing.Printing.PrintDocument
    Friend WithEvents tID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tRate As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TESTID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TEST As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents RATE As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PrintLaserBill As System.Drawing.Printing.PrintDocument
    Friend WithEvents PrintBillDoubleRate As System.Drawing.Printing.PrintDocument

    Dim raw() As String
    Dim Query As String
    Dim KeySender, NextKey As TextBox
    ''' <summary>
    ''' The connection object is built when the form is constructed, using mdiform's IPAddress and
    ''' MySQLPort at that moment. It is not opened here, and a later change to those values does not
    ''' affect it.
    ''' </summary>
    Dim cn As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD;database=Labsoft")
    Dim read As MySqlDataReader
    Public NewSample, CustomerID, PackageID, ReportID As String
    Private TestsToRequest As String
    Private TestChanged As Boolean = False
    Private DiscountChanged As Boolean = False
    Private PaymentChanged As Boolean = False
    Public newBill As Boolean = False
    Public ActBillNumber, NewBillNo As String
    Private TOrder As Integer
    Private IsFemale, IsChild As Boolean
    Private CustomerName As String
    Private CustomerEdit As Boolean = False
    Private AutoEmail As New AutoCompleteStringCollection
    Private CameFromUP As Boolean = False
    Private OldUser As Boolean
    Private DiscountReason As String
    Private TBigTests As Integer
    Dim xPrinterName As String = ""
    Dim xFileName As String = ""
    Dim tMargin As Integer = 20
    Dim BMargin As Integer = 50
    ''' <summary>
    ''' FontName is read from mdiform.rptFontname at construction, and every font below except NFont
    ''' derives from it and FontSize.
    ''' </summary>
    Dim FontName As String = mdiform.rptFontname
    Dim FontSize As Integer = 10
    Dim HFontName As String = "Bauhaus Hv BT"
    ''' <summary>
    ''' With FontSize at 10, NFont and hFont are 16 point bold, sFont, suFont and sbFont are 8
    ''' point, and pFont, bFont and uFont are 10 point.
    ''' </summary>
    Dim NFont As New Font(HFontName, FontSize + 6, FontStyle.Bold)
    Dim pFont As New Font(FontName, FontSize)
    Dim hFont As New Font(FontName, FontSize + 6, FontStyle.Bold)
    Dim sFont As New Font(FontName, FontSize - 2)
    Dim suFont As New Font(FontName, FontSize - 2, FontStyle.Bold)
    Dim bFont As New Font(FontName, FontSize, FontStyle.Bold)
    Dim uFont As New Font(FontName, FontSize, FontStyle.Underline)
    Dim StartTest As Integer
    Dim RepTest As Integer
    Dim sbFont As New Font(FontName, FontSize - 2, FontStyle.Bold) 'Job id font
    ''' <summary>
    ''' Header and Footer are only declared here, so they remain Nothing until assigned.
    ''' </summary>
    Dim Header As IO.MemoryStream
    Dim Footer As IO.MemoryStream

End Class
