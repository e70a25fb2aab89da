' Handles result entry for the sample ID typed into TxtSid: stepping that ID up or down, saving a
' barcode image and opening a print preview, changing the bill status, filling default values and
' calculating derived values in the DGW1 grid. In the grid, each row is identified by a code in
' cell 9, and its value is in cell 2. BtnCalc_Click walks the rows from top to bottom and carries
' running totals, so a derived row only sees inputs from rows above it. The database helpers open
' a connection, read rows and dispose the connection in Finally, and they show a message box
' instead of throwing on a MySqlException.
Imports MySql.Data.MySqlClient
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Windows
Imports System.Drawing
Imports System.Math
Imports Spire.Barcode

Partial Public Class tech
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Barcode control that btnPrint_Click renders to SampleID.jpg under the user's application
    ''' data folder, replacing the previous file each time a report is prepared.
    ''' </summary>
    Private WithEvents Bcc1 As Spire.Barcode.Forms.BarCodeControl

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Close()
    End Sub

    ''' <summary>
    ''' Shows FrmBill before writing to its bill box, then copies the current sample ID into that
    ''' box and focuses it.
    ''' </summary>
    Private Sub BtnReprint_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs)
        FrmBill.Show()
        FrmBill.TxtBill.Text = TxtSid.Text
        FrmBill.TxtBill.Focus()
    End Sub

    Private Sub btnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrint.Click
        ' Only six-character IDs go on, so "12345" returns before the barcode, the print state or
        ' the panel change.
        If Len(TxtSid.Text) <> 6 Then Return
        ' The barcode is drawn unrotated, with the ID as text below the bars, so the saved image
        ' carries a readable copy of the sample ID.
        Bcc1.Rotate = 0.0
        Bcc1.ShowText = True
        Bcc1.ShowTextOnBottom = True
        Bcc1.Data = TxtSid.Text
        Bcc1.SaveToFile(Application.UserAppDataPath & "\SampleID.jpg")
        ' These print counters and flags, and PageSE, are reset before the document is bound, so a
        ' new preview starts at page 1 with nothing carried over from the previous sample.
        ShowHead = ShowHeader.Checked
        StartTest = 0
        TotalPages = 0
        PrintPage = 1
        PrintSingle = False
        CBCPrinted = False
        HasCBC = False
        PageSE.Clear()
        PrintPreviewControl1.Document = PrintDocument1
        ' The preview is drawn again for the sample now on screen.
        PrintPreviewControl1.InvalidatePreview()
        ' Panel1 is moved to the form's corner and sized 8 pixels narrower and 20 pixels shorter
        ' than the form, so the preview nearly fills it.
        Panel1.Left = 0
        Panel1.Top = 0
        Panel1.Width = Me.Width - 8
        Panel1.Height = Me.Height - 20
        ' PaperSize is measured in hundredths of an inch, so 830 by 1170 gives an 8.3 by 11.7 inch
        ' page.
        PrintDocument1.DefaultPageSettings.PaperSize = New System.Drawing.Printing.PaperSize("custom", 830, 1170)
        LoadStatus()
        Panel1.Visible = True
    End Sub

    ''' <summary>
    ''' A bill status of "0" or "2" is moved to "3", and any other status to "6".
    ''' </summary>
    Private Sub BtnApprove_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If mdiform.BillStatus = "0" Or mdiform.BillStatus = "2" Then
            UpdateBill(TxtSid.Text, "3")
        Else
            UpdateBill(TxtSid.Text, "6")
        End If
        ' This reads mdiform.BillStatus as it stands after UpdateBill; upload and email are
        ' enabled for any value other than "8", "9" or "3".
        If mdiform.BillStatus <> "8" And mdiform.BillStatus <> "9" And mdiform.BillStatus <> "3" Then
            BtnUpload.Enabled = True
            BtnEmail.Enabled = True
        End If
        ' The status and the tree are reloaded last, so both show the status just written.
        LoadStatus()
        mdiform.PopulateTree()
    End Sub

    Private Sub BtnPre_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPre.Click
        ' IDs of five characters or fewer are left unchanged. Str puts a leading space before
        ' positive numbers and Trim removes it, while Val drops leading zeros, so "012345" becomes
        ' "12344".
        If Len(TxtSid.Text) <= 5 Then Return
        TxtSid.Text = Trim(Str(Val(TxtSid.Text) - 1))
    End Sub

    Private Sub BtnNext_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnNext.Click
        If Len(TxtSid.Text) <= 5 Then Return
        TxtSid.Text = Trim(Str(Val(TxtSid.Text) + 1))
    End Sub

    ''' <summary>
    ''' Scrolling hides ComboBox1, so it is not left visible while the grid rows move under it.
    ''' </summary>
    Private Sub DGW1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles DGW1.Scroll
        If ComboBox1.Visible = True Then
            ComboBox1.Visible = False
        End If
    End Sub

    Private Sub btnOther_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOther.Click
        ' The form is restored to normal size before it is given the sample ID and raised, so a
        ' minimised window comes back into view.
        With OtherTests
            .WindowState = FormWindowState.Normal
            .TxtBill.Text = TxtSid.Text
            .Show()
            .BringToFront()
        End With
    End Sub
    Private Sub btnMail_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        MsgBox("Email option not Enabled")
    End Sub

    ''' <summary>
    ''' Works in one pass: input codes copy cell 2 into local Decimals, and derived codes write
    ''' formatted results back. Every Decimal starts at zero, so a derived row whose inputs are
    ''' missing or sit lower in the grid is skipped by its Val check.
    ''' </summary>
    Private Sub BtnCalc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnCalc.Click
        Dim HeightCm, WeightKg, Trig, ccre, BUN As Decimal
        Dim HDL, HbA1c, Creatinine As Decimal
        Dim Albumin As Decimal, ace As Decimal, TotalChol As Decimal
        Dim Globulin As Decimal
        Dim LDL, bil0, ach1, TotalProtein As Decimal, VLDL As Decimal
        For v As Integer = 0 To DGW1.Rows.Count - 1
            If DGW1.Rows(v).Cells(9).Value = "417" Then
                ' Val gives a Double that counts as true when it is non-zero, so a zero, blank or
                ' non-numeric entry leaves the variable at its earlier value.
                If Val(DGW1.Rows(v).Cells(2).Value) Then TotalChol = DGW1.Rows(v).Cells(2).Value
            End If
            If DGW1.Rows(v).Cells(9).Value = "238" Then
                If Val(DGW1.Rows(v).Cells(2).Value) Then HDL = DGW1.Rows(v).Cells(2).Value
            End If
            If DGW1.Rows(v).Cells(9).Value = "232" Then
                If Val(DGW1.Rows(v).Cells(2).Value) Then HbA1c = DGW1.Rows(v).Cells(2).Value
            End If
            If DGW1.Rows(v).Cells(9).Value = "726" Then
                ' Example: HbA1c 6 gives 6 × 28.7 − 46.7 = 125.50.
                If Val(HbA1c) Then DGW1.Rows(v).Cells(2).Value = ((HbA1c * 28.7) - 46.7).ToString("0.00")
            End If
            If DGW1.Rows(v).Cells(9).Value = "45" Then
                If Val(DGW1.Rows(v).Cells(2).Value) Then bil0 = DGW1.Rows(v).Cells(2).Value
            End If
            If DGW1.Rows(v).Cells(9).Value = "566" Then
                If Val(DGW1.Rows(v).Cells(2).Value) Then ccre = DGW1.Rows(v).Cells(2).Value
            End If
            If DGW1.Rows(v).Cells(9).Value = "353" Then
                ' Both inputs must be non-zero. For example, bil0 1 and ccre 4 give 25.00.
                If Val(bil0) <> 0 And Val(ccre) <> 0 Then DGW1.Rows(v).Cells(2).Value = ((bil0 / ccre) * 100).ToString("0.00")
            End If
            If DGW1.Rows(v).Cells(9).Value = "428" Then
                If Val(DGW1.Rows(v).Cells(2).Value) Then
                    Trig = DGW1.Rows(v).Cells(2).Value
                    ' Example: Trig 100 gives VLDL 20.
                    If Val(Trig) Then VLDL = Trig / 5
                End If
            End If
            ' An entered value here wins and VLDL becomes TotalChol − HDL − LDL, replacing the Trig-based
            ' VLDL. Otherwise LDL is derived instead: with TotalChol 140, HDL 100 and Trig 100, VLDL is 20
            ' and LDL is 20.0.
            If DGW1.Rows(v).Cells(9).Value = "268" Then
                If Val(DGW1.Rows(v).Cells(2).Value) Then
                    LDL = DGW1.Rows(v).Cells(2).Value
                    VLDL = (TotalChol - HDL - LDL)
                Else
                    VLDL = (Trig / 5)
                    LDL = (TotalChol - HDL - VLDL)
                End If
                If Val(LDL) Then DGW1.Rows(v).Cells(2).Value = LDL.ToString("0.0")
            End If
            ' This row must sit below rows 428 and 268 in the grid to receive VLDL.
            If DGW1.Rows(v).Cells(9).Value = "459" Then
                If Val(VLDL) Then DGW1.Rows(v).Cells(2).Value = VLDL.ToString("0.0")
            End If
            If DGW1.Rows(v).Cells(9).Value = "138" Then
                ' TotalChol 200 and HDL 50 give 4.0.
                If Val(TotalChol) <> 0 And Val(HDL) <> 0 Then DGW1.Rows(v).Cells(2).Value = (TotalChol / HDL).ToString("0.0")
            End If
            If DGW1.Rows(v).Cells(9).Value = "267" Then
                ' Uses the LDL left by row 268, whether it was entered or derived, so this row
                ' must come after it.
                If Val(LDL) <> 0 And Val(HDL) <> 0 Then DGW1.Rows(v).Cells(2).Value = (LDL / HDL).ToString("0.0")
            End If
            If DGW1.Rows(v).Cells(9).Value = "87" Then
                If Val(DGW1.Rows(v).Cells(2).Value) Then
                    ach1 = DGW1.Rows(v).Cells(2).Value
                End If
            End If
            If DGW1.Rows(v).Cells(9).Value = "85" Then
                If Val(DGW1.Rows(v).Cells(2).Value) Then
                    ace = DGW1.Rows(v).Cells(2).Value
                End If
            End If
            If DGW1.Rows(v).Cells(9).Value = "86" Then
                ' Writes ach1 minus ace only when both are non-zero. For example, 5.0 and 3.5 give
                ' 1.5.
                If Val(ace) <> 0 And Val(ach1) <> 0 Then DGW1.Rows(v).Cells(2).Value = (ach1 - ace).ToString("0.0")
            End If
            If DGW1.Rows(v).Cells(9).Value = "420" Then
                If Val(DGW1.Rows(v).Cells(2).Value) Then TotalProtein = DGW1.Rows(v).Cells(2).Value
            End If
            If DGW1.Rows(v).Cells(9).Value = "43" Then
                If Val(DGW1.Rows(v).Cells(2).Value) Then Albumin = DGW1.Rows(v).Cells(2).Value
            End If
            If DGW1.Rows(v).Cells(9).Value = "212" Then
                ' Globulin is recomputed every time this row is met, even from zero inputs, but it
                ' is written only when the difference is non-zero. For example, 7.0 − 4.0 gives
                ' 3.0.
                Globulin = (TotalProtein - Albumin)
                If Val(Globulin) Then DGW1.Rows(v).Cells(2).Value = Globulin.ToString("0.0")
            End If
            If DGW1.Rows(v).Cells(9).Value = "31" Then
                ' Relies on the Globulin set at row 212, so that row must come first. Albumin 4.0
                ' and Globulin 3.0 give 1.3.
                If Val(Albumin) <> 0 And Val(Globulin) <> 0 Then DGW1.Rows(v).Cells(2).Value = (Albumin / Globulin).ToString("0.0")
            End If
            If DGW1.Rows(v).Cells(9).Value = "239" Then
                If Val(DGW1.Rows(v).Cells(2).Value) Then HeightCm = DGW1.Rows(v).Cells(2).Value
            End If
            If DGW1.Rows(v).Cells(9).Value = "462" Then
                If Val(DGW1.Rows(v).Cells(2).Value) Then WeightKg = DGW1.Rows(v).Cells(2).Value
            End If
            If DGW1.Rows(v).Cells(9).Value = "106" Then
                ' HeightCm is divided by 100 and squared: HeightCm 170 and WeightKg 70 give 70 / 2.89 = 24.2.
                If Val(HeightCm) <> 0 And Val(WeightKg) <> 0 Then DGW1.Rows(v).Cells(2).Value = (WeightKg / ((HeightCm / 100) * (HeightCm / 100))).ToString("0.0")
            End If
            If DGW1.Rows(v).Cells(9).Value = "104" Then
                ' The entered value is divided by 2.1428 before it is stored. For example, 30
                ' becomes BUN 14.0, which rows 105 and 112 use.
                If Val(DGW1.Rows(v).Cells(2).Value) Then BUN = Val(DGW1.Rows(v).Cells(2).Value) / 2.1428
            End If
            If DGW1.Rows(v).Cells(9).Value = "381" Then
                If Val(DGW1.Rows(v).Cells(2).Value) Then Creatinine = Val(DGW1.Rows(v).Cells(2).Value)
            End If
            If DGW1.Rows(v).Cells(9).Value = "768" Then
                ' cSex is upper-cased before the comparison, so "male" matches too. Any other
                ' value, including an empty one, takes the second formula.
                If cSex.ToUpper = "MALE" Then
                    Dim Sc, Ss As Double
                    ' Ss caps the creatinine ratio at 1 and Sc floors it at 1, so only one
                    ' exponent term differs from 1. For example, Creatinine 1.8 gives a ratio of
                    ' 2, 2 ^ −1.209 = 0.4326, and 141 × 0.4326 × 1.159 = 70.7 at caAge 0.
                    Ss = Min(Creatinine / 0.9, 1)
                    Sc = Max(Creatinine / 0.9, 1)
                    ' With Creatinine 0.9 both ratios are 1, so at caAge 0 the result is 141 × 1.159 =
                    ' 163.4.
                    DGW1.Rows(v).Cells(2).Value = (141 * Ss ^ -0.411 * Sc ^ -1.209 * 0.993 ^ caAge * 1.159).ToString("0.0")
                Else
                    ' Same form with a 0.7 divisor, a −0.329 exponent and an extra 1.018 factor.
                    ' Unlike most derived rows, this row is written without checking its inputs.
                    Dim Sc, Ss As Double
                    Ss = Min(Creatinine / 0.7, 1)
                    Sc = Max(Creatinine / 0.7, 1)
                    ' With Creatinine 0.7 and caAge 0: 141 × 1.018 × 1.159 = 166.4.
                    DGW1.Rows(v).Cells(2).Value = (141 * Ss ^ -0.329 * Sc ^ -1.209 * 0.993 ^ caAge * 1.018 * 1.159).ToString("0.0")
                End If
            End If
            If DGW1.Rows(v).Cells(9).Value = "105" Then
                If Val(BUN) Then DGW1.Rows(v).Cells(2).Value = BUN.ToString("0.0")
            End If
            If DGW1.Rows(v).Cells(9).Value = "112" Then
                ' BUN here is the divided value from row 104. For example, 14.0 and Creatinine 1.0
                ' give 14.0.
                If Val(BUN) <> 0 And Val(Creatinine) <> 0 Then DGW1.Rows(v).Cells(2).Value = (BUN / Creatinine).ToString("0.0")
            End If
        Next
    End Sub

    ''' <summary>
    ''' Empties AutoDefValue, then adds every non-null Value stored for this test and section in the
    ''' schema named by mdiform.ClientID. If MySQL throws, the list keeps whatever was added before
    ''' the error.
    ''' </summary>
    Private Sub LoadAutoDefValues(ByVal TestName As String, ByVal Section As String)
        AutoDefValue.Clear()
        Try
            cn.Open()
            ' The schema name is joined into the text, while the test and section go in as
            ' parameters.
            Query = "SELECT `Value` FROM `" & mdiform.ClientID & "`.`defaultvalues` WHERE `Test` =@Test and `Section`=@Section;"
            Dim cmd As New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@Test", TestName)
            cmd.Parameters.AddWithValue("@Section", Section)
            Dim read As MySqlDataReader = cmd.ExecuteReader
            If read.HasRows Then
                Do While read.Read
                    If Not IsDBNull(read("Value")) Then AutoDefValue.Add(read("Value"))
                Loop
            End If
            read.Close()
            cn.Close()
        Catch myerror As MySql.Data.MySqlClient.MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Sub
    ''' <summary>
    ''' Opens the connection once for all rows. For each row with a test name in cell 1, it looks up
    ''' defaults marked 'yes' for the section in cell 6.
    ''' </summary>
    Private Sub LoadDefValues()
        Dim cmd As MySqlCommand
        Dim read As MySqlDataReader
        Try
            cn.Open()
            For x As Integer = 0 To DGW1.Rows.Count - 1
                ' Rows whose test cell is unset are skipped; with late binding, an empty string
                ' also compares equal to Nothing.
                If Not DGW1.Rows(x).Cells(1).Value = Nothing Then

                    Query = "SELECT `Value` FROM `" & mdiform.ClientID & "`.`defaultvalues` WHERE `Test` =@Test and `Section`=@Section and `Default`='yes';"
                    cmd = New MySqlCommand(Query, cn)
                    cmd.Parameters.AddWithValue("@Test", CStr(DGW1.Rows(x).Cells(1).Value))
                    cmd.Parameters.AddWithValue("@Section", Convert.ToString(DGW1.Rows(x).Cells(6).Value))
                    read = cmd.ExecuteReader
                    If read.HasRows Then
                        Do While read.Read
                            ' Cell 2 is filled only while it is empty, so typed values are kept
                            ' and the first non-null default wins.
                            If DGW1.Rows(x).Cells(2).Value = "" Then
                                If Not IsDBNull(read("Value")) Then DGW1.Rows(x).Cells(2).Value = read("Value")
                            End If
                        Loop
                    End If
                    ' Each reader is closed before the next row's command runs on the same
                    ' connection, because a MySQL connection allows only one open reader at a
                    ' time.
                    read.Close()
                End If
            Next
            cn.Close()
        Catch myerror As MySql.Data.MySqlClient.MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Sub
    Private Sub DGW1_CellEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGW1.CellEnter
        ' Entering the Value column shows the history unless mdiform.Features is "1"; in that case
        ' LstHistory keeps its current visibility. Any other column hides it.
        If DGW1.Columns(DGW1.CurrentCell.ColumnIndex).Name = "Value" Then
            If mdiform.Features <> "1" Then
                ShowHistory()
            End If
        Else
            LstHistory.Visible = False
        End If
    End Sub

    Private Sub ChkHead_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ChkHead.CheckedChanged
        ' The status is reloaded before the results, for the sample currently in TxtSid.
        LoadStatus()
        LoadResults(TxtSid.Text)
    End Sub

    ''' <summary>
    ''' Returns True when Tests has a row for this bill number with TestName 'CBC' or 'CBC + ESR'.
    ''' The Return inside Try still runs Finally, so cn1 is disposed on every path, and a database
    ''' error gives False.
    ''' </summary>
    Private Function CheckCBCBill() As Boolean
        Try
            cn1.Open()
            Query1 = "Select * from `" & mdiform.ClientID & "`.`Tests` where `BillNo`=@BillNo and (`TestName`='CBC' or `TestName`='CBC + ESR');"
            Dim cmd As New MySqlCommand(Query1, cn1)
            cmd.Parameters.AddWithValue("@BillNo", TxtSid.Text)
            read1 = cmd.ExecuteReader
            If read1.HasRows Then
                Return True
            Else
                Return False
            End If
        Catch myerror As MySql.Data.MySqlClient.MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn1.Dispose()
        End Try
        Return False
    End Function
    ''' <summary>
    ''' Returns the Value of the last matching test for the first sample row with this sid, or an
    ''' empty string when nothing matches or the query fails.
    ''' </summary>
    Private Function GetCBCValues(ByVal TestName As String) As String
        Dim tmpValue As String = ""
        Try
            cn1.Open()
            Query1 = "SELECT `Value` FROM h360.tests where `Tests`.`Sid`=(select `id` from h360.sample where `sid`=@Sid Limit 1) and `Tests`.`TestName`= @TestName;"
            Dim cmd As New MySqlCommand(Query1, cn1)
            cmd.Parameters.AddWithValue("@Sid", TxtSid.Text)
            ' A space is appended to the name, so a name passed as "ABC" is matched against "ABC
            ' ".
            cmd.Parameters.AddWithValue("@TestName", TestName & " ")
            read1 = cmd.ExecuteReader
            If read1.HasRows Then
                Do While read1.Read
                    tmpValue = read1("Value")
                Loop
            End If
            read1.Close()
            cn1.Close()
        Catch myerror As MySql.Data.MySqlClient.MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn1.Dispose()
        End Try
        Return tmpValue
    End Function
    Private Sub DGW1_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles DGW1.KeyDown
        ' F4 runs the same calculation as the button.
        If e.KeyCode = Keys.F4 Then
            BtnCalc.PerformClick()
        ElseIf e.KeyCode = Keys.Enter Then
            ' Enter on the last row moves focus to BtnSave. Otherwise, one more Enter keystroke is
            ' queued only when the next row is coloured DarkSeaGreen or LightSkyBlue.
            If DGW1.CurrentRow.Index = DGW1.Rows.Count - 1 Then
                BtnSave.Focus()
            ElseIf DGW1.Rows(DGW1.CurrentRow.Index + 1).DefaultCellStyle.BackColor = Color.DarkSeaGreen Or DGW1.Rows(DGW1.CurrentRow.Index + 1).DefaultCellStyle.BackColor = Color.LightSkyBlue Then
                SendKeys.Send("{enter}")
            End If
        End If
    End Sub
End Class
