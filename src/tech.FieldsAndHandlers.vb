' Holds the shared state and event handlers of a test-result entry form. Its fields cover database
' connections built from the parent MDI form's server settings, a family of report fonts sized
' from one configured base, print-layout flags, and a map from test names to analyzer codes.
' Handlers watch the results grid DGW1, where they move focus, recalculate, place a history list
' under a cell and attach value suggestions. Other handlers pass the bill number in TxtSid to
' other forms for history, SMS, CBC import and online report links. Several handlers write to
' My.Settings and save at once, so the choice persists; others drive an envelope print and the
' report preview's zoom and scrolling.
Imports MySql.Data.MySqlClient
Imports System.Text
Imports System.Security.Cryptography
Imports System.IO

Partial Public Class tech
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Six connections share the same server, port and account from mdiform. No database is named
    ''' in the string, so statements on them need database-qualified table names or a prior database
    ''' switch.
    ''' </summary>
    Dim cn As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD")
    Dim cn1 As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD")
    Dim cn2 As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD")
    Dim cn3 As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD")
    Dim cn4 As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD")
    Dim cn5 As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD")
    ''' <summary>
    ''' This connection goes to a separate web host with its own user and a named database. No port
    ''' is given, so the connector's default port applies.
    ''' </summary>
    Dim cnWeb As New MySqlConnection("server=" & mdiform.WebServer & ";user id=" & mdiform.WebUid & ";" & _
          "password=" & mdiform.WebPwd & ";database=" & mdiform.WebDB)
    Dim DT As New DataTable
    Public EmailID As String = ""
    Public CusName As String = ""
    Public TechName As String = ""
    Public Designation As String = ""
    Dim ReptoDr As Boolean = False
    ''' <summary>
    ''' 277 is the Win32 vertical-scroll message, sent to the preview control with SB_ codes by the
    ''' mouse-wheel handler.
    ''' </summary>
    Const WM_VSCROLL As Int32 = 277

    ''' <summary>
    ''' All report fonts are built once from the configured base name and size. For example, a base
    ''' of 10 gives NFont 22 bold, AFont and BigFont 14, and the small and comment fonts 8. A base
    ''' of 2 or less makes the Font constructor throw for the smaller sizes.
    ''' </summary>
    Dim FontName As String = mdiform.rptFontname
    Dim FontSize As Integer = mdiform.rptFontsize
    Dim pFont As New Font(FontName, FontSize)
    Dim NFont As New Font(FontName, FontSize + 12, FontStyle.Bold)
    Dim AFont As New Font(FontName, FontSize + 4)
    Dim sFont As New Font(FontName, FontSize - 2)
    Dim pageNumFont As New Font(FontName, FontSize - 2)
    Dim CommentFont As New Font(FontName, FontSize - 2, FontStyle.Italic)
    Dim bFont As New Font(FontName, FontSize, FontStyle.Bold)
    Dim uFont As New Font(FontName, FontSize, FontStyle.Underline)
    Dim buFont As New Font(FontName, FontSize, (FontStyle.Bold Or FontStyle.Underline))
    Dim piFont As New Font(FontName, FontSize, FontStyle.Italic)
    Dim BigFont As New Font(FontName, FontSize + 4)
    Dim StartTest As Integer = 0
    Dim PageBreak As Boolean = False
    Dim PageSE As New List(Of Integer)
    Dim PrintPage As Integer = 0
    Dim PrintSingle As Boolean = False
    Dim HasSpTests As Boolean = False
    Dim HasCBC As Boolean = False
    Dim WithCBC As Boolean = False
    Dim CBCPrinted As Boolean = False
    Dim drawRect As New RectangleF
    Dim drawFormat As New StringFormat
    Dim CultureStart As Integer = 0
    Dim StartCulture As Integer = 0
    Dim CultureHead As String = ""
    Dim ColonyCount As Integer = 0
    Dim tResponse As Boolean = True

    Public AutoDefValue As New AutoCompleteStringCollection
    Dim BackupPDF As Boolean = False
    Dim ShowHead As Boolean = True
    Dim ShowSign As Boolean = False
    ''' <summary>
    ''' Case-insensitive lookup from a grid test name to the analyzer parameter code passed to
    ''' GetCBCValues. Several names can share one code: both PCV spellings map to HCT.
    ''' </summary>
    Public CBCTests As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase) From {
        {"neutrophils", "GRAN%"},
        {"lymphocytes", "LYM%"},
        {"eosinophils", "MID%"},
        {"MCH", "MCH"},
        {"MCHC", "MCHC"},
        {"MCV", "MCV"},
        {"PCV", "HCT"},
        {"PCV(HCT)", "HCT"},
        {"total r.b.c count", "RBC"},
        {"total wbc count", "WBC"},
        {"platelet count", "PLT"},
        {"Monocytes", "MONO%"},
        {"Basophils", "BASO%"},
        {"haemoglobin", "HGB"}}

    ''' <summary>
    ''' Hides the history list when it loses focus; DGW1_LostFocus does the same for the grid.
    ''' </summary>
    Private Sub LstHistory_LostFocus(sender As Object, e As System.EventArgs) Handles LstHistory.LostFocus
        LstHistory.Visible = False
    End Sub

    ''' <summary>
    ''' Sizes the history list to its items and places it over the given grid cell. Height is (items
    ''' + 1) * ItemHeight + 10; for example, 4 items of height 13 give 75 pixels. Width matches the
    ''' cell.
    ''' </summary>
    Private Sub Show_HistoryBox(ByVal iRowIndex As Integer, ByVal iColumnIndex As Integer)
        Dim iListBoxHeight As Integer
        Dim iXCorr As Integer = 0
        Dim iYCorr As Integer = 0
        Dim iNewListBoxWidth As Integer
        'Listbox should fit the datagridview on form
        iNewListBoxWidth = 0
        iListBoxHeight = 0

        'determine new height of listbox
        'default size of listbox is too big for less items so resize ti depending on number of items in the list

        iListBoxHeight = (LstHistory.Items.Count + 1) * LstHistory.ItemHeight + 10

        'get current cell rectangle details
        Dim r As Rectangle = New Rectangle
        ' The rectangle is relative to the grid. With False the full cell bounds are returned even
        ' when the cell is partly scrolled out of view.
        r = DGW1.GetCellDisplayRectangle(iColumnIndex, iRowIndex, False)

        'set correct Y coordinate of listbox
        'if cell Y coordinate is in upper half of the datagridview display listbox DOWN otherwise display it UP
        If (r.Y - 30) > DGW1.Height / 2 Then
            iYCorr = r.Y + DGW1.Top - iListBoxHeight + 8
        Else
            iYCorr = r.Y + DGW1.Top + 30
        End If

        'set correct X coordinate of listbox
        If (r.X + LstHistory.Width + r.Width) > DGW1.Width Then
            iXCorr = r.X
        Else
            iXCorr = r.X
        End If

        ' Fetch the location and show it.
        iNewListBoxWidth = r.Width

        With LstHistory
            .SetBounds(iXCorr, iYCorr, iNewListBoxWidth, iListBoxHeight)
            .Visible = True
        End With
    End Sub

    Private Sub DGW1_KeyUp(sender As Object, e As System.Windows.Forms.KeyEventArgs)
        ' F4 runs the calculate button. Enter on the last row hands focus to Save; on any other
        ' row it recalculates.
        If e.KeyCode = Keys.F4 Then
            BtnCalc.PerformClick()
        ElseIf e.KeyCode = Keys.Enter Then
            If DGW1.CurrentRow.Index = DGW1.Rows.Count - 1 Then
                BtnSave.Focus()
            Else
                CalculateResults()
            End If
        End If
    End Sub

    Private Sub btnHistory_Click(sender As Object, e As EventArgs) Handles btnHistory.Click
        With frmHistory
            .WindowState = FormWindowState.Normal
            .Show()
            ' The history form is keyed by customer id, looked up from the bill number, not by the
            ' bill itself.
            .LblCid.Text = GetCustID(TxtSid.Text)
            .LblName.Text = lblName.Text
            .BringToFront()
        End With
    End Sub

    Private Sub btnSmsLink_Click(sender As Object, e As EventArgs) Handles btnSmsLink.Click
        ' Sets the SMS mode and bill number before showing the status form.
        mdiform.SMSType = "LINK"
        SMSStatus.SMSBillNo = TxtSid.Text
        SMSStatus.Show()
    End Sub
    Private Sub BtnOnline_Click(sender As Object, e As EventArgs) Handles BtnOnline.Click
        Dim FileName As String
        Dim FolderName As String
        Dim inputBytes As Byte()
        Dim hash As Byte()
        Dim md5Hasher As MD5 = MD5.Create()
        Dim sbuilder As New StringBuilder
        inputBytes = Encoding.ASCII.GetBytes(TxtSid.Text)
        hash = md5Hasher.ComputeHash(inputBytes)
        Dim finalFile As String
        Dim finalFolder As String

        ' "x2" writes each of the 16 hash bytes as two lowercase hex digits, 32 characters in all.
        For i As Integer = 0 To hash.Length - 1
            sbuilder.Append(hash(i).ToString("x2"))
        Next
        FileName = sbuilder.ToString()

        inputBytes = Encoding.ASCII.GetBytes(mdiform.SMSPDFFOLDER)
        hash = md5Hasher.ComputeHash(inputBytes)
        sbuilder = New StringBuilder()
        For i As Integer = 0 To hash.Length - 1
            sbuilder.Append(hash(i).ToString("x2"))
        Next
        ' Mid is 1-based, so this keeps characters 1 through 10.
        FolderName = Mid(sbuilder.ToString(), 1, 10)
        finalFolder = New Uri(mdiform.UploadURL).GetLeftPart(UriPartial.Authority) & "/" & FolderName & "/"
        finalFile = Mid(FileName, 1, 10)

        finalFile = finalFolder & finalFile & ".pdf"
        Process.Start(finalFile)

    End Sub
    Private Sub BtnSms_Click(sender As Object, e As EventArgs) Handles BtnSms.Click
        ' Tiers "1" and "2" are refused, and "3" sends an ALERT SMS. Any other value does nothing.
        If mdiform.Features = "1" Then
            MsgBox("   This Advanced Feature Not Availiable." & vbNewLine & _
                   "   Please Upgrade The Software To Get This Feature" & vbNewLine & _
                   vbNewLine & "   Contact : 9000 00 00 00, 9000 000 000" _
                   , MsgBoxStyle.Exclamation, "FEATURE NOT ACTIVATED")
        ElseIf mdiform.Features = "2" Then
            MsgBox("   This Advanced Feature Not Availiable." & vbNewLine & _
                   "   Please Upgrade The Software To Get This Feature" & vbNewLine & _
                   vbNewLine & "   Contact : 9000 00 00 00, 9000 000 000" _
                   , MsgBoxStyle.Exclamation, "FEATURE NOT ACTIVATED")
        ElseIf mdiform.Features = "3" Then
            mdiform.SMSType = "ALERT"
            SMSStatus.SMSBillNo = TxtSid.Text
            SMSStatus.Show()
        End If
    End Sub

    Private Sub chkPrinter_CheckedChanged(sender As Object, e As EventArgs) Handles chkPrinter.CheckedChanged
        mdiform.AskForPrinter = chkPrinter.Checked
    End Sub

    Private Sub DGW1_CellEndEdit(sender As Object, e As DataGridViewCellEventArgs) Handles DGW1.CellEndEdit
        ' Any edit disables printing.
        btnPrint.Enabled = False
        ' If the next row has one of the two highlight colours, an extra Enter is sent so the
        ' cursor moves past it. On the last row Enter is sent unconditionally.
        If DGW1.CurrentRow.Index < DGW1.Rows.Count - 1 Then
            If DGW1.Rows(DGW1.CurrentRow.Index + 1).DefaultCellStyle.BackColor = Color.DarkSeaGreen Or _
                DGW1.Rows(DGW1.CurrentRow.Index + 1).DefaultCellStyle.BackColor = Color.LightSkyBlue Then
                SendKeys.Send("{enter}")
            End If
        Else
            SendKeys.Send("{enter}")
        End If
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        ' Toggles the width of column 2, the value column, between 150 and 700, with the arrow
        ' text showing the next action.
        If Button8.Text = ">" Then
            Button8.Text = "<"
            DGW1.Columns(2).Width = 700
        Else
            Button8.Text = ">"
            DGW1.Columns(2).Width = 150
        End If
    End Sub

    Private Sub PrnEnvelop_Click(sender As Object, e As EventArgs) Handles PrnEnvelop.Click
        ' Picks the first paper size named as a DL envelope in either wording. If none matches,
        ' the printer's default size is kept but still turned to landscape.
        For i As Integer = 0 To PrintDocument2.PrinterSettings.PaperSizes.Count - 1
            If PrintDocument2.PrinterSettings.PaperSizes(i).PaperName.Contains("Envelope DL") Or PrintDocument2.PrinterSettings.PaperSizes(i).PaperName.Contains("DL Envelope") Then
                PrintDocument2.DefaultPageSettings.PaperSize = PrintDocument2.PrinterSettings.PaperSizes(i)
                Exit For
            End If
        Next

        PrintDocument2.DefaultPageSettings.Landscape = True

        PrintDocument2.Print()
    End Sub

    ''' <summary>
    ''' Reloads customer details for the bill, then draws four lines at fixed positions. In default
    ''' print units these are hundredths of an inch, so x = 550 is 5.5 inches in. HasMorePages is
    ''' never set, so one page prints.
    ''' </summary>
    Private Sub PrintDocument2_PrintPage(sender As System.Object, e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintDocument2.PrintPage
        SetCustomerDetails(TxtSid.Text)
        e.Graphics.DrawString(TxtSid.Text, bFont, Brushes.Black, 550, 100)
        e.Graphics.DrawString(CustomerName, bFont, Brushes.Black, 550, 120)
        e.Graphics.DrawString(cAge & " / " & cSex, pFont, Brushes.Black, 550, 140)
        e.Graphics.DrawString("Dr. " & DoctorName, pFont, Brushes.Black, 550, 160)
    End Sub

    Private Sub DGW1_LostFocus(sender As Object, e As EventArgs) Handles DGW1.LostFocus
        LstHistory.Visible = False
    End Sub

    Public Sub New()
        InitializeComponent()
        ' Made an MDI child before its window exists: set in Load, Mono's window is replaced and a
        ' late paint of the closed form ends the program.
        Me.MdiParent = mdiform
    End Sub

    Private Sub PrintPreviewControl1_MouseWheel(sender As Object, e As MouseEventArgs) Handles PrintPreviewControl1.MouseWheel

        ' Ctrl plus wheel zooms and the plain wheel scrolls by pages.
        If Control.ModifierKeys = Keys.Control Then
            Dim Zoom As Double = PrintPreviewControl1.Zoom
            ' Increase/decrease the Zoom using my formula.
            Zoom += (e.Delta / 1200) * (1 + Zoom / 2)
            ' Adjust your min and max Zoom Values.
            If Zoom < 0.1 Then Zoom = 0.1
            If Zoom > 5 Then Zoom = 5
            ' This ensures only values adjusted to 10% (0.1). So it won't return weird number such as 127.68090718352316 after calculation.
            Zoom = Fix(Zoom * 10) / 10
            PrintPreviewControl1.Zoom = Zoom
        Else
            If e.Delta < 0 Then
                SendMessage(PrintPreviewControl1.Handle, WM_VSCROLL, SB_PAGEDOWN, IntPtr.Zero)
            Else
                SendMessage(PrintPreviewControl1.Handle, WM_VSCROLL, SB_PAGEUP, IntPtr.Zero)
            End If
            ' ENDSCROLL follows each page step to complete the scroll message sequence.
            SendMessage(PrintPreviewControl1.Handle, WM_VSCROLL, SB_ENDSCROLL, IntPtr.Zero)
        End If
    End Sub

    Private Sub ShowHeader_Click(sender As Object, e As EventArgs) Handles ShowHeader.Click
        ' Checked already holds the new state when Click fires. Answering No flips it back, so the
        ' setting is saved only on Yes.
        If ShowHeader.Checked = True Then
            If MsgBox("Do You want to Show Header and Footer In Report Print?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                My.Settings.ShowHeader = ShowHeader.Checked
                My.Settings.Save()
            Else
                ShowHeader.Checked = False
            End If
        Else
            If MsgBox("Do You want to Hide Header and Footer from Report Print?", MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                My.Settings.ShowHeader = ShowHeader.Checked
                My.Settings.Save()
            Else
                ShowHeader.Checked = True
            End If
        End If
    End Sub

    Private Sub btnWhatsapp_Click(sender As Object, e As EventArgs) Handles btnWhatsapp.Click
        Dim temp As String = InputBox("Please Enter Phone Number...", "ENTER PHONE NUMBER", Mobile)
        ' Len checks only for 10 characters, not that they are digits. Cancelling the prompt
        ' returns an empty string, which is rejected here.
        If Len(temp) = 10 Then
            ' Header and signature are turned on only while the PDF is generated, then turned off
            ' again. The Win7 setting chooses between the two PDF generators.
            ShowHead = True
            ShowSign = True
            If Not My.Settings.Win7 Then
                PrintToPDF(True)
            Else
                PdfReport(True)
            End If
            ShowSign = False
            ShowHead = False
            Try
                Dim mUrl As String = ""
                If chkWhatsapp.Checked Then
                    ' The app scheme and the web address both prefix the number with +91. Only the
                    ' web form HTML-encodes the text.
                    mUrl = "whatsapp://send?phone=+91" & temp & "&text=Dear " & CustomerName & " Your Test Report is Ready !"
                Else
                    mUrl = "https://web.whatsapp.com/send?phone=+91" & temp & "&text=" & _
                        System.Net.WebUtility.HtmlEncode("Dear " & CustomerName & " Your Test Report is Ready !")
                End If

                ' Remaining spaces are escaped as %20 so the URL survives Process.Start.
                Process.Start(mUrl.Replace(" ", "%20"))
            Catch ex As Exception
                MsgBox(ex.Message)
            End Try
        Else
            MsgBox("Phone Number Incorrect")
        End If
    End Sub
    Private Sub chkWhatsapp_Click(sender As Object, e As EventArgs) Handles chkWhatsapp.Click
        ' Saved at once so the chosen WhatsApp target persists.
        My.Settings.UseWAPP = chkWhatsapp.Checked
        My.Settings.Save()
    End Sub
    Private Sub BtnCBC_Click(sender As Object, e As EventArgs) Handles BtnCBC.Click
        ' And evaluates both sides, so CheckCBCBill runs even when AutoCBC is off. When both hold,
        ' the dedicated CBC form takes over and grid filling is skipped.
        If mdiform.AutoCBC = "yes" And CheckCBCBill() Then
            With FrmCBC
                .WindowState = FormWindowState.Normal
                .Show()
                .TxtBill.Text = TxtSid.Text
                .BringToFront()
            End With
            Exit Sub
        End If

        For Each tRow As Object In Me.DGW1.Rows

            ' Only rows whose test name maps to a CBC code and whose value cell is blank are
            ' filled, so entered values are never overwritten.
            If Me.CBCTests.ContainsKey(tRow.cells(1).value.ToString.ToLower) And Trim(tRow.cells(2).value) = "" Then
                tRow.cells(2).value = Me.GetCBCValues(Me.CBCTests(tRow.cells(1).value.ToString.ToLower))
            End If

        Next
    End Sub

    Private Sub BtnUp_Click(sender As Object, e As EventArgs) Handles BtnUp.Click
        ' Moves the current row up one place by removing and reinserting it; row 0 stays put. The
        ' current cell then follows the row to its new index.
        If Me.DGW1.Rows.Count > 1 Then
            Dim rIndex As Integer = Me.DGW1.CurrentRow.Index
            If rIndex <> 0 And rIndex < Me.DGW1.Rows.Count Then
                Dim tRow As DataGridViewRow = Me.DGW1.Rows(rIndex)
                Me.DGW1.Rows.RemoveAt(rIndex)
                Me.DGW1.Rows.Insert(rIndex - 1, tRow)
                Me.DGW1.CurrentCell = Me.DGW1.Rows(rIndex - 1).Cells(1)
            End If
        End If
    End Sub
    Private Sub BtnSMSResult_Click(sender As Object, e As EventArgs) Handles BtnSMSResult.Click
        ' Tier "1" is refused. Otherwise the result can be sent only when BillStatus is "6" or
        ' "7", which the final message treats as approved.
        If mdiform.Features = "1" Then
            MsgBox("   This Advanced Feature Not Availiable." & vbNewLine & _
                   "   Please Upgrade The Software To Get This Feature" & vbNewLine & _
                   vbNewLine & "   Contact : 9000 00 00 00, 9000 000 000" _
                   , MsgBoxStyle.Exclamation, "FEATURE NOT ACTIVATED")
        ElseIf mdiform.BillStatus = "6" Or mdiform.BillStatus = "7" Then
            With SMSStatus
                .SMSBillNo = TxtSid.Text
            End With
            mdiform.SMSType = "SINGLE"
            ' The message reads "<test> value is : <value> <unit> (Normal Range - <range>)" with
            ' line breaks, from columns 1, 2, 4 and 5. A blank value asks the user to pick a test.
            If DGW1.CurrentRow.Cells(2).Value <> "" Then
                mdiform.SMSResult = DGW1.CurrentRow.Cells(1).Value + " value is : " + vbNewLine + DGW1.CurrentRow.Cells(2).Value + " " + DGW1.CurrentRow.Cells(4).Value + vbNewLine + " (Normal Range - " + DGW1.CurrentRow.Cells(5).Value + ")"
                SMSStatus.Show()
            Else
                MsgBox("Please Select the Test Name to Send")
            End If
        Else
            MsgBox("The Results are Not Approved. Please Approve", MsgBoxStyle.Information)
        End If
    End Sub
    Private Sub DGW1_EditingControlShowing(sender As Object, e As DataGridViewEditingControlShowingEventArgs) Handles DGW1.EditingControlShowing
        ' Suggestions are loaded for the current test from columns 1 and 6 only when the Value
        ' column is edited. They are then attached to the TextBox editor when that column is index
        ' 2.
        If Me.DGW1.Columns(Me.DGW1.CurrentCell.ColumnIndex).Name = "Value" Then
            LoadAutoDefValues(DGW1.CurrentRow.Cells(1).Value, DGW1.CurrentRow.Cells(6).Value)
            Dim tBox As TextBox = TryCast(e.Control, TextBox)
            If Not tBox Is Nothing Then
                If Me.DGW1.CurrentCell.ColumnIndex = 2 Then
                    ' The grid reuses its editing TextBox, so these autocomplete settings can
                    ' remain on it for later cells.
                    tBox.AutoCompleteMode = AutoCompleteMode.Suggest
                    tBox.AutoCompleteCustomSource = Me.AutoDefValue
                    tBox.AutoCompleteSource = System.Windows.Forms.AutoCompleteSource.CustomSource
                End If
            End If
        End If
    End Sub
End Class
