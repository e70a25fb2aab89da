' Declares the shared state of the application's MDI parent form as one designer-generated partial
' piece of mdiform: the menu items, panel, grid, timer and picture box, the MySQL connections and
' readers, and a long list of public configuration and print-layout fields that any code holding
' the form can read and write. The Dispose override releases the component container before
' handing off to the base Form. The class also states that mdiform implements IMessageFilter, so
' the form can be registered to see window messages before they are dispatched. The Imports make
' MySQL, mail, file, threading and PdfSharp types available by short name throughout the class.
Imports MySql.Data.MySqlClient
Imports System.Net.Mail
Imports System.IO
Imports System.Threading
Imports PdfSharp
Imports PdfSharp.Drawing
Imports PdfSharp.Pdf

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class mdiform
    Inherits System.Windows.Forms.Form
    Implements IMessageFilter

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally guarantees MyBase.Dispose runs even if disposing the component container
        ' throws, so the base Form still releases its window handle and resources.
        Try
            ' disposing is False when called from a finalizer, when other managed objects may
            ' already be finalized, so the container is only disposed on an explicit Dispose call;
            ' a form with no components leaves the field Nothing and skips this step.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The same flag is passed on so the Form's own cleanup follows the same managed versus
            ' finalizer split.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents fields let Handles clauses bind to these controls; assigning a new instance moves
    ''' the handlers to the new object, and setting one to Nothing detaches them.
    ''' </summary>
    Friend WithEvents tlsReport As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents TlsCustomer As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents PnlSearch As System.Windows.Forms.Panel
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents cID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DataGridViewTextBoxColumn1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cMobile As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cEmail As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents cLocation As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents tlsAcc As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PurchaseToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PaymentsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PartiesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ProductsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ActivityLogsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents UploadStatus As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents CBCLISTENToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ThisDayName As System.Windows.Forms.TextBox
    Friend WithEvents EXPORTPRICELISTToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' SnoozeTimer is a Windows Forms Timer, so its Tick event runs on the UI thread and can touch
    ''' controls without Invoke.
    ''' </summary>
    Friend WithEvents SnoozeTimer As System.Windows.Forms.Timer
    Friend WithEvents licNotice As System.Windows.Forms.PictureBox
    Friend WithEvents ClinicToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CLEARDATAToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem2 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents EXPORTCUSTOMERDATAToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlsPrint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlsCustomQuery As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BookingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ConsultingDoctorsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents BillingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ItemMasterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Tlsmenu_ClinicStatement As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlsSpecialTests As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Antibiotics As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tlsOutSource As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OutSourcingToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LABTooltem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CLINICToolItem As System.Windows.Forms.ToolStripMenuItem

    ''' <summary>
    ''' Class-level Dim fields are Private. A MySqlConnection allows only one open data reader at a
    ''' time, so holding several connections lets several readers stay open together; each reader
    ''' must be closed before its connection runs another command.
    ''' </summary>
    Dim cn As MySqlConnection
    Dim cn1 As MySqlConnection
    Dim CnWeb As MySqlConnection
    ''' <summary>
    ''' One As clause covers every name in the list, so read, read1 and readWeb are all
    ''' MySqlDataReader, and all start as Nothing.
    ''' </summary>
    Dim read, read1, readWeb As MySqlDataReader
    ''' <summary>
    ''' raw is an array reference that stays Nothing until assigned, so indexing it before then
    ''' throws NullReferenceException.
    ''' </summary>
    Dim raw() As String
    ''' <summary>
    ''' Both MySQLPort and IPAddress are String because the As clause covers both names; a port held
    ''' here needs conversion before any numeric use.
    ''' </summary>
    Public MySQLPort, IPAddress As String
    Public SMSPDFFOLDER As String
    Dim Query, Query1, QueryWeb As String
    Dim NRaw As Integer
    Dim WebUploadStatus As String
    Dim CBCcn As MySqlConnection
    Dim CBCread As MySqlDataReader
    Dim CBCQuery As String
    Dim totalBuffer As String
    Dim LogCn As MySqlConnection
    Dim LogQuery As String
    Dim LogRead As MySqlDataReader
    ''' <summary>
    ''' iniFile is typed Object, so member calls on it are late-bound and resolved only at run time;
    ''' a misspelled member fails with MissingMemberException when reached rather than at compile
    ''' time.
    ''' </summary>
    Public iniFile As Object
    Public CBCMake As String
    Public Distributor As Integer
    Public PatientPhoneNumber As String
    Public PatientLocation As String
    Public ReferredBy As String
    Public BillDiscount As String
    Public DiscountRoundOff As String
    Public PatientSearch As String
    Public RSBYDiscount As String
    Public AutoSaveDoctors As String
    Public AutoSaveLocations As String
    Public OldBillEditHours As String
    Public NewReport As String
    Public PanelWidth As Integer
    Public BookingSMS As String
    Public rptFontname As String
    Public rptFontsize As Integer
    Public SMSType As String
    Public SMSResult As String
    Public BillNo As String
    Public PName As String
    Public AgeSex As String
    Public Phone As String
    Public SIDNo As String
    Public Total As String
    Public Discount As String
    Public GTotal As String
    Public Advance As String
    Public SampleDate As String
    Public ReportDate As String
    Public TestName As String
    Public Amount As String
    Public Balance As String
    Public LocationInReport As String
    Public BarcodeInReport As String
    Public PLocation As String
    Public PBarcode As String
    Public Clients As String
    Public Features As String
    Public Validity As String
    Public WebPwd As String
    Public WebUid As String
    Public WebDB As String
    Public WebServer As String
    Public LicExpired As String
    ''' <summary>
    ''' ShowLAB and the neighbouring on/off options are Strings, not Booleans, so an unset option
    ''' holds Nothing rather than False.
    ''' </summary>
    Public ShowLAB As String
    Public EnableCulture As String
    Public ShowMethods As String
    Public NeverEdit As String
    Public ShowHeading As String
    Public AutoPrint As String
    Public FromEmail As String
    Public EmailPassword As String
    Public EmailServer As String
    Public SSLEnabled As String
    Public LabName As String
    Public LabAddress As String
    Public LabTel As String
    Public LabTime As String
    Public BkupCmd As String
    Public BkupFolder As String
    Public PortCBC As String
    Public BaudCBC As String
    Public AutoCBC As String
    Public ListenCBC As String
    Public CBCSecurity As String
    Public CBCIntegration As String
    Public showIpOp As String
    Public BarcodePrinting As String
    Public DuplicateBill As String
    Public BarcodeType As String
    Public ResultStyle As String
    Public SmsString1 As String
    Public SmsString2 As String
    Public SMSUserID As String
    Public SMSPassword As String
    Public SMSSenderID As String
    Public SMSUpload As String
    Public UploadURL As String
    Public SMSGateway As String
    Public PrintTestRequest As String
    Public AutoSendSMS As String
    ''' <summary>
    ''' Reminder and SMTPPort are Integers and hold 0 until assigned.
    ''' </summary>
    Public Reminder As Integer
    Public SMTPPort As Integer
    Public PDFFolder As String
    ''' <summary>
    ''' Shared fields belong to the class rather than an instance: there is one CusStart,
    ''' BillStatus, Psid, Technician and TechID for the whole application, reachable as
    ''' mdiform.CusStart without a form reference and kept when a form instance closes.
    ''' </summary>
    Public Shared CusStart As String
    Public Shared BillStatus As String
    Public Shared Psid As String
    Public Shared Technician As String
    Public Shared TechID As String
    Public Status As Integer
    Public Tries As Integer
    Public ClientID As String
    Public LoadCustomer As Boolean
    Public LockAccounts As String
    Public PdfBackup As String
    Public Clinic As String
    Public DoubleRates As String
    ''' <summary>
    ''' BillLandScape is a Boolean and reads False until assigned.
    ''' </summary>
    Public BillLandScape As Boolean
    Public PrinterType As String
    Public BillPaperSize As String
    Public PrintTechDetails As String
    Public PrintSignature As String
    ''' <summary>
    ''' LeftSign, RightSign and MidSign are all String because they share one As clause.
    ''' </summary>
    Public LeftSign, RightSign, MidSign As String
    Public BillHeader As String
    Public PrescriptionHeader As String
    Public PrescriptionFooter As String
    Public BillFooter As String
    Public BillTopMargin As Integer
    Public BillBottomMargin As Integer
    Public BillLeftMargin As Integer
    Public ReportLeftMargin As Integer
    Public PDFLeftMargin As Integer
    Public TestGap As Integer
    Public PDFTestGap As Integer
    Public SectionPrintCenter As String
    Public EndOfReport As String
    Public PageNumPrint As String
    Public TestPosition As String
    Public ValuePosition As String
    Public UnitPosition As String
    Public NormalPosition As String
    Public SectionPosition As String
    Public PDFTestPosition As String
    Public PDFValuePosition As String
    Public PDFUnitPosition As String
    Public PDFNormalPosition As String
    Public PDFSectionPosition As String
    Public TestHeading As String
    Public ValueHeading As String
    Public UnitHeading As String
    Public NormalHeading As String
    Public HideReportTime As String
    Public HideApproveTime As String
    Public RefBy As String
    Public PidNo As String
    Public GroupHeading As String
    Public PrintTechInBill As String
    Public PrintTechBold As String
    Public TopMargin As Integer
    Public BottomMargin As Integer
    Public PDFTopMargin As Integer
    Public PDFBottomMargin As Integer
    Public EmailBody As String
    Public LockEmail As String
    Public BcodePrinter As String
    Public BillPrinter As String
    Public ReportPrinter As String
    Public AutoRecieve As String
    Public PrintLock As String
    Public AbnormalAlert As String
    Public AutoBoldAbnormal As String
    Public ResultAlign As String
    Public HasCBC As Boolean
    Public AskForPrinter As Boolean
    Public FinalNotes As String
    Public PageNotes As String
    Public PrintBothNotes As String
    ''' <summary>
    ''' ReportType is Shared, unlike the surrounding per-instance print settings, so every mdiform
    ''' instance sees and changes the same value.
    ''' </summary>
    Public Shared ReportType As String
    Public AbnormalPrint As String
    Dim readBuffer As String
    ''' <summary>
    ''' Both Bytenumber and ByteToRead are Integer and start at 0.
    ''' </summary>
    Dim Bytenumber, ByteToRead As Integer
    ''' <summary>
    ''' byteEnd is a Char array reference that is Nothing until an array is assigned.
    ''' </summary>
    Dim byteEnd() As Char
    Dim comOpen As Boolean
    Public PrintEosin As Boolean
    ''' <summary>
    ''' Keeping the Thread in a field leaves a reference for later checks such as IsAlive or Join;
    ''' code run on that thread is off the UI thread, so any control access from it must go through
    ''' Invoke.
    ''' </summary>
    Private WebUpdateThread As Thread
    Dim showbill As String
    ''' <summary>True while LAB / CLINIC shows the clinic's day list and menus.</summary>
    Dim ClinicView As Boolean
    ''' <summary>
    ''' AutoDr and AutoLoc are both AutoCompleteStringCollection and are Nothing until created, so a
    ''' text box cannot be pointed at them before that.
    ''' </summary>
    Public AutoDr, AutoLoc As AutoCompleteStringCollection
    Dim RowC As Integer
    ''' <summary>
    ''' Header and Footer are both MemoryStream references, Nothing until assigned; a MemoryStream
    ''' keeps its bytes in memory and must be positioned back to 0 before rereading what was
    ''' written.
    ''' </summary>
    Dim Header, Footer As MemoryStream
    Dim yPOS As Integer
End Class
