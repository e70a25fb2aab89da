' Declares the shared state of a Windows Forms window: the controls whose events it handles, two
' MySQL connections with a reader for each, page margin and page counters, ListView edit state,
' and the text, streams and images that describe a customer report. Every field is an instance
' field, so all methods of the form share one copy per open window. The connection strings are
' built when the form instance is created, from the address and port that mdiform holds at that
' moment. Dispose releases the designer's component container before the base form cleans up.
Imports MySql.Data.MySqlClient
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Drawing.Drawing2D
Imports Spire.Pdf
Imports Spire.Pdf.Graphics
Imports Spire.Barcode
Imports System.IO
Imports OfficeOpenXml
Imports System.Drawing.Text


<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FrmMultiTests
    Inherits System.Windows.Forms.Form

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets methods bind to these controls' events through Handles clauses, and Friend
    ''' makes them reachable from other code in the same assembly.
    ''' </summary>
    Friend WithEvents PDFEmail As System.Windows.Forms.Button
    Friend WithEvents Bcc1 As Spire.Barcode.Forms.BarCodeControl
    Friend WithEvents StatusPanel As System.Windows.Forms.Panel
    Friend WithEvents LblUpload As System.Windows.Forms.Label
    Friend WithEvents stsEmail As System.Windows.Forms.Label
    Friend WithEvents BtnApprove As System.Windows.Forms.Button
    ''' <summary>
    ''' These twelve fields are the grid's columns, kept by their designer names.
    ''' </summary>
    Friend WithEvents ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents TestName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Value As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Nextc As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Unit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Range As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column5 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Section As System.Windows.Forms.DataGridViewTextBoxColumn

    Dim Query As String
    ''' <summary>
    ''' Nothing opens here; a method must call Open before querying. If mdiform's address or port
    ''' changes later, this instance keeps the old values.
    ''' </summary>
    Dim cn As New MySqlConnection("server=" & (mdiform.IPAddress) & ";Port=" & (mdiform.MySQLPort) & ";user id=laboratory;password=YOUR_DB_PASSWORD;database=labsoft_out")
    Dim read As MySqlDataReader
    Dim raw() As String
    Dim Query1 As String
    Dim tTests As String
    ''' <summary>
    ''' A second connection to the same database, paired with read1, lets a second result set be
    ''' read while read is still open, because a MySQL connection serves only one open reader at a
    ''' time.
    ''' </summary>
    Dim cn1 As New MySqlConnection("server=" & (mdiform.IPAddress) & ";Port=" & (mdiform.MySQLPort) & ";user id=laboratory;password=YOUR_DB_PASSWORD;database=labsoft_out")
    Dim read1 As MySqlDataReader
    Dim TestsLoaded As Boolean
    Dim LocEmail As String

    ''' <summary>
    ''' These margins and counters hold 0 until a method assigns them.
    ''' </summary>
    Dim LMargin As Integer
    Dim RMargin As Integer
    Dim TMargin As Integer
    Dim BMargin As Integer
    Dim PageNumber As Integer
    Dim TotalPages As Integer
    Dim CultureEnd As Integer
    Dim BiogramStart As Integer

    ''' <summary>
    ''' These fields hold the ListView cell being edited and whether that edit was cancelled.
    ''' </summary>
    Dim bCancelEdit As Boolean
    Dim CurrentSB As ListViewItem.ListViewSubItem
    Dim CurrentItem As ListViewItem

    Dim VerifyQuery As String
    ''' <summary>
    ''' Public fields let the caller set the sample and package before showing the form.
    ''' </summary>
    Public SampleID As String
    Public PackID As String
    Public Mobile As String
    Public TestComment As String

    ''' <summary>
    ''' These start as empty strings rather than Nothing, so string members such as Length work
    ''' before a caller sets them.
    ''' </summary>
    Public EmailID As String = ""
    Public CusName As String = ""
    Public TechName As String = ""
    Public Designation As String = ""
    Dim ReptoDr As Boolean = False

    ''' <summary>
    ''' The streams stay Nothing until loaded.
    ''' </summary>
    Dim TechSign As System.IO.MemoryStream
    Dim Header As System.IO.MemoryStream
    Dim Footer As System.IO.MemoryStream
    Dim TechDetails As String

    Private CustomerId As String
    Private CustomerName As String
    Private LabName As String
    Private RefNum As String
    Private cAge As String
    Private cSex As String
    Private DoctorName As String
    Private RegDate As String
    Private ReportDate As String
    Private Technician As String
    Private LabIncharge As String
    Private Signature As System.Drawing.Image
    Private HeaderImage As System.Drawing.Image
    Private FooterImage As System.Drawing.Image
    Dim WbcGraph As System.Drawing.Image
    Dim RbcGraph As System.Drawing.Image
    Dim PltGraph As System.Drawing.Image


    Private GroupHeadName As String
    Private SectionName As String
    Private pTestName As String
    Private TestValue As String
    Private TestUnit As String
    Private RefRange As String
    Private TestMethod As String
    Dim ShowHead As Boolean = True
    Private ThisBillNo As String = ""
    ''' <summary>
    ''' The rectangle and format are created once with the form and then reused.
    ''' </summary>
    Private drawRect As New RectangleF
    Private drawFormat As New StringFormat
    Dim SaveOnly As Object = True

    Dim PDFFileName As String
    Dim PDFSubject As String

    ''' <summary>
    ''' InitializeComponent must run first so the WithEvents controls exist before any handler
    ''' touches them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base form dispose even if disposing the components throws; components
        ' is skipped when Nothing or when called from a finalizer.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
