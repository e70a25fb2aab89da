Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Imports System.IO
Imports System.Drawing.Drawing2D
Imports System.Threading

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class tech
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base Dispose run even when disposing the component list
        ' throws.
        Try
            ' components stays Nothing when the designer adds no non-visual components, so the
            ' check is required before calling Dispose.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents LabelStats As System.Windows.Forms.Label
    Friend WithEvents DGW1 As System.Windows.Forms.DataGridView
    Friend WithEvents BtnUp As System.Windows.Forms.Button
    Friend WithEvents BtnDown As System.Windows.Forms.Button
    Friend WithEvents btnPrint As System.Windows.Forms.Button
    Friend WithEvents btnExit As System.Windows.Forms.Button
    Friend WithEvents BtnSave As System.Windows.Forms.Button
    Friend WithEvents BtnNext As System.Windows.Forms.Button
    Friend WithEvents BtnPre As System.Windows.Forms.Button
    Friend WithEvents BtnCalc As System.Windows.Forms.Button
    Friend WithEvents btnOther As System.Windows.Forms.Button
    ''' <summary>
    ''' This is declared as a ListBox despite its name. ComboBox members such as DropDownStyle and
    ''' the Text-driven selection do not exist on it.
    ''' </summary>
    Friend WithEvents ComboBox1 As System.Windows.Forms.ListBox
    Friend WithEvents ChkHead As System.Windows.Forms.CheckBox
    Friend WithEvents BtnCBC As System.Windows.Forms.Button
    Friend WithEvents BtnSMSResult As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument
    Friend WithEvents BtnEmail As System.Windows.Forms.Button
    Friend WithEvents BtnUpload As System.Windows.Forms.Button
    Friend WithEvents BtnSms As System.Windows.Forms.Button
    Friend WithEvents BtnApprove As System.Windows.Forms.Button
    Friend WithEvents StatusPanel As System.Windows.Forms.Panel
    Friend WithEvents LblUpload As System.Windows.Forms.Label
    Friend WithEvents stsEmail As System.Windows.Forms.Label
    Friend WithEvents PrintDialog1 As System.Windows.Forms.PrintDialog
    Friend WithEvents ProcessTimer As System.Windows.Forms.Timer
    Friend WithEvents btnDrEmail As System.Windows.Forms.Button
    Friend WithEvents LstHistory As System.Windows.Forms.ListBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents btnHistory As System.Windows.Forms.Button
    Friend WithEvents btnSmsLink As System.Windows.Forms.Button
    Friend WithEvents BtnOnline As System.Windows.Forms.Button
    Friend WithEvents BilledDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents chkPrinter As System.Windows.Forms.CheckBox
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents PrnEnvelop As System.Windows.Forms.Button
    Friend WithEvents PrintDocument2 As System.Drawing.Printing.PrintDocument
    Friend WithEvents ShowHeader As System.Windows.Forms.CheckBox
    Friend WithEvents stsPDF As System.Windows.Forms.Label
    Friend WithEvents TestName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Nextc As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Unit As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Range As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column3 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Column4 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents btnWhatsapp As System.Windows.Forms.Button
    Friend WithEvents chkWhatsapp As System.Windows.Forms.CheckBox
    Friend WithEvents PLTImage As System.Windows.Forms.PictureBox
    Friend WithEvents RBCImage As System.Windows.Forms.PictureBox
    Friend WithEvents WBCImage As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' A MySqlConnection allows only one open MySqlDataReader at a time. Readers that are open
    ''' together therefore need separate connections, and each numbered connection is paired with
    ''' its own query string.
    ''' </summary>
    Dim raw As String
    Dim Query2 As String
    Dim Query3 As String
    Dim Query4 As String
    Dim Query5 As String
    Dim QueryWeb As String
    Dim readWeb As MySqlDataReader
    Dim tTests As String
    Dim da As MySqlDataAdapter
    Dim BlankValues, EnterPressed As Boolean
    Dim BlankValueTests As String
    Private bCancelEdit As Boolean
    Private CurrentSB As ListViewItem.ListViewSubItem
    Private CurrentItem As ListViewItem
    Private VerifyQuery As String
    Public SampleID As String
    Public PackID As String
    Public Mobile As String
    Public TestComment As String
    Public CultureTests() As String
    Dim CultureEnd As Integer
    Dim BiogramStart As Integer
    ''' <summary>
    ''' Declared with IntPtr for the handle and both message parameters, so the signature matches
    ''' the Win32 call in both 32-bit and 64-bit processes. Auto picks the Unicode entry point on
    ''' current Windows.
    ''' </summary>
    Private Declare Auto Function SendMessage Lib "user32.dll" Alias "SendMessage" (ByVal hWnd As IntPtr, _
    ByVal msg As Integer, ByVal wp As IntPtr, ByVal lp As IntPtr) As IntPtr
    ''' <summary>
    ''' 522 is the decimal form of the standard Win32 code &amp;H20A. The wheel delta goes in the
    ''' high word of wParam, in multiples of 120 per notch.
    ''' </summary>
    Private Const WM_MOUSEWHEEL As Integer = 522
    ''' <summary>
    ''' With WM_VSCROLL, the scroll request below goes in the low word of wParam, and lParam is zero
    ''' unless the message targets a scroll-bar control.
    ''' </summary>
    Private Const SB_LINEUP As Integer = 0
    Private Const SB_LINEDOWN As Integer = 1
    Private Const SB_PAGEUP As Integer = 2
    Private Const SB_PAGEDOWN As Integer = 3
    ''' <summary>
    ''' This ends a scroll sequence. It is sent after the line or page requests, so the target
    ''' finishes the scroll the way it would after a mouse scroll.
    ''' </summary>
    Private Const SB_ENDSCROLL As Integer = 8

    Dim caAge As String
    Dim Technician, LabIncharge As String
    ''' <summary>
    ''' Each Image holds unmanaged GDI+ memory that is released only when Dispose is called, not
    ''' when the field is overwritten.
    ''' </summary>
    Dim HeaderImage As System.Drawing.Image
    Dim FooterImage As System.Drawing.Image
    Dim WbcGraph As System.Drawing.Image
    Dim RbcGraph As System.Drawing.Image
    Dim PltGraph As System.Drawing.Image
    Dim GroupHeadName, SectionName As String
    Dim pTestName, TestValue, TestUnit, RefRange, TestMethod As String
    Dim LMargin, RMargin, TMargin, BMargin As Integer
    Dim tGap As Integer
    Dim TestData As ArrayList
    Dim bmpPLT, bmpWBC, bmpRBC As Bitmap
    Dim PDFSend As Boolean
    Dim UploadStatus As Boolean
End Class
