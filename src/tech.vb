' Loads a bill's report data from the MySQL schema named by mdiform.ClientID and keeps it in form
' fields for printing and preview. Any change to TxtSid runs loadData, SetCustomerDetails and
' LoadResults in that order, and SetCustomerDetails fills the patient, doctor, date and technician
' fields through connection cn. SetSignDetails and SetHeaderNFooter use the separate cn1
' connection, reader and query text to fetch three signature blocks and the client's header and
' footer images as in-memory streams. The print handlers reset the page counter at the start of
' each pass, keep the largest page count seen for the page label, and afterward put the standard
' print controller back.
Imports MySql.Data
Imports MySql.Data.MySqlClient

Imports System.Drawing.Printing
Imports System.IO
Imports System.Data.SqlClient
Imports PdfSharp.Drawing
Imports Spire.Barcode
Imports PdfSharp.Pdf
Imports System.Drawing.Imaging

Partial Public Class tech
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Holds the bill number; every change reloads the report, and SetSignDetails reads it for the
    ''' 'approved' signature lookups.
    ''' </summary>
    Friend WithEvents TxtSid As System.Windows.Forms.TextBox
    Friend WithEvents PrintPreviewControl1 As System.Windows.Forms.PrintPreviewControl
    Friend WithEvents lblPages As System.Windows.Forms.Label
    ''' <summary>
    ''' Shows the report time: the stored RepDate when it differs from the registration Date,
    ''' otherwise the current time, as set in SetCustomerDetails.
    ''' </summary>
    Friend WithEvents RepDate As System.Windows.Forms.DateTimePicker
    Friend WithEvents ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Value As System.Windows.Forms.DataGridViewTextBoxColumn

    ''' <summary>
    ''' Query and read go with connection cn in SetCustomerDetails, and Query1 and read1 go with cn1
    ''' in SetSignDetails and SetHeaderNFooter, so the two paths never share a reader.
    ''' </summary>
    Dim Query As String
    Dim Query1 As String
    Dim read As MySqlDataReader
    Dim read1 As MySqlDataReader
    
    ''' <summary>
    ''' Image bytes of the client's header and footer. A NULL column leaves the previous stream in
    ''' place, and a missing client row sets both to Nothing.
    ''' </summary>
    Dim Header, Footer As System.IO.MemoryStream
    ''' <summary>
    ''' Right-hand signature block, either three trimmed lines (user name, designation, department)
    ''' or a fixed caption. TechSign holds the matching signature image, or Nothing.
    ''' </summary>
    Dim TechDetails As String
    Dim TechSign As System.IO.MemoryStream
    ''' <summary>
    ''' LeftDetails/LeftSignature and MidDetails/MidSignature follow the same rules for the left and
    ''' middle slots.
    ''' </summary>
    Dim LeftDetails As String
    Dim LeftSignature As System.IO.MemoryStream
    Dim MidDetails As String
    Dim MidSignature As System.IO.MemoryStream
    Dim CustomerId As String
    Dim CustomerName As String
    Dim cAge As String
    Dim cSex As String
    Dim DoctorName As String
    Dim RegDate As String
    Dim ReportDate As String
    Dim Signature As System.Drawing.Image
    ''' <summary>
    ''' PageNumber is reset to 0 at BeginPrint. TotalPages only grows, so it keeps the largest count
    ''' reached by any pass.
    ''' </summary>
    Dim PageNumber As Integer
    Dim TotalPages As Integer
    Dim b As Single

    ''' <summary>
    ''' Resolves each of the three signature slots from its mdiform setting by exact, case-sensitive
    ''' match. 'approved' loads the login row of the technician stored on the bill in TxtSid, 'nil'
    ''' blanks the slot, and the four '... by' values give a caption with no image. Any other value
    ''' is taken as a login ID after every 'id' substring is removed, so 'id12' queries ID '12'.
    ''' When a query returns several rows the last one wins, and no row blanks the slot.
    ''' </summary>
    Private Sub SetSignDetails()
        If mdiform.LeftSign = "approved" Then
            ' The nested select finds the technician ID stored in Bill.Tech for this bill number,
            ' so the slot follows that user.
            Query1 = "SELECT `UserName`, `Designation`,`Department`, `Signature` FROM `" + mdiform.ClientID + "`.`Login` WHERE `ID` =(Select `Tech` From `" + mdiform.ClientID + "`.`Bill` WHERE `BillNo`=@BillNo) ;"
            Try
                cn1.Open()
                Dim cmd As New MySqlCommand(Query1, cn1)
                cmd.Parameters.AddWithValue("@BillNo", TxtSid.Text)
                read1 = cmd.ExecuteReader
                If read1.HasRows Then
                    Do While read1.Read()
                        LeftDetails = Trim(read1("UserName")) + vbNewLine + Trim(read1("Designation")) + vbNewLine + Trim(read1("Department"))

                        ' A NULL Signature clears LeftSignature, so no earlier image is kept.
                        If Not IsDBNull(read1("Signature")) Then
                            Dim barr() As Byte
                            barr = read1("Signature")
                            LeftSignature = New MemoryStream(barr)
                        Else
                            LeftSignature = Nothing
                        End If

                    Loop
                Else
                    LeftDetails = ""
                    LeftSignature = Nothing
                End If

                cn1.Close()
            Catch ex As MySqlException
                ' Only MySqlException is caught. The dialog offers Retry and Cancel, but the
                ' choice is not read here, so the slot's fields stay as they were before the
                ' failing step.
                MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
            Finally
                cn1.Dispose()
            End Try
        ElseIf mdiform.LeftSign = "nil" Then
            LeftDetails = ""
            LeftSignature = Nothing
        ElseIf mdiform.LeftSign = "verified by" Then
            LeftDetails = "Verified By"
            LeftSignature = Nothing
        ElseIf mdiform.LeftSign = "checked by" Then
            LeftDetails = "Checked By"
            LeftSignature = Nothing
        ElseIf mdiform.LeftSign = "entered by" Then
            LeftDetails = "Entered By"
            LeftSignature = Nothing
        ElseIf mdiform.LeftSign = "approved by" Then
            LeftDetails = "Approved By"
            LeftSignature = Nothing
        Else
            Query1 = "SELECT `UserName`, `Designation`,`Department`, `Signature` FROM `" + mdiform.ClientID + "`.`Login` WHERE `ID` =@ID ;"
            Try
                cn1.Open()
                Dim cmd As New MySqlCommand(Query1, cn1)
                ' Replace strips every 'id' occurrence, not only a leading one; for example 'id5'
                ' becomes '5'. The result is passed as a string parameter.
                cmd.Parameters.AddWithValue("@ID", mdiform.LeftSign.Replace("id", ""))
                read1 = cmd.ExecuteReader
                If read1.HasRows Then
                    Do While read1.Read()
                        LeftDetails = Trim(read1("UserName")) + vbNewLine + Trim(read1("Designation")) + vbNewLine + Trim(read1("Department"))

                        If Not IsDBNull(read1("Signature")) Then
                            Dim barr() As Byte
                            barr = read1("Signature")
                            LeftSignature = New MemoryStream(barr)
                        Else
                            LeftSignature = Nothing
                        End If

                    Loop
                Else
                    LeftDetails = ""
                    LeftSignature = Nothing
                End If

                cn1.Close()
            Catch ex As MySqlException
                MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
            Finally
                cn1.Dispose()
            End Try
        End If

        'middle------------------------------

        If mdiform.MidSign = "approved" Then
            ' Same lookup as the left slot, writing MidDetails and MidSignature.
            Query1 = "SELECT `UserName`, `Designation`,`Department`, `Signature` FROM `" + mdiform.ClientID + "`.`Login` WHERE `ID` =(Select `Tech` From `" + mdiform.ClientID + "`.`Bill` WHERE `BillNo`=@BillNo) ;"
            Try
                cn1.Open()
                Dim cmd As New MySqlCommand(Query1, cn1)
                cmd.Parameters.AddWithValue("@BillNo", TxtSid.Text)
                read1 = cmd.ExecuteReader
                If read1.HasRows Then
                    Do While read1.Read()
                        MidDetails = Trim(read1("UserName")) + vbNewLine + Trim(read1("Designation")) + vbNewLine + Trim(read1("Department"))

                        If Not IsDBNull(read1("Signature")) Then
                            Dim barr() As Byte
                            barr = read1("Signature")
                            MidSignature = New MemoryStream(barr)
                        Else
                            MidSignature = Nothing
                        End If

                    Loop
                Else
                    MidDetails = ""
                    MidSignature = Nothing
                End If

                cn1.Close()
            Catch ex As MySqlException
                MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
            Finally
                cn1.Dispose()
            End Try
        ElseIf mdiform.MidSign = "nil" Then
            MidDetails = ""
            MidSignature = Nothing
        ElseIf mdiform.MidSign = "verified by" Then
            MidDetails = "Verified By"
            MidSignature = Nothing
        ElseIf mdiform.MidSign = "checked by" Then
            MidDetails = "Checked By"
            MidSignature = Nothing
        ElseIf mdiform.MidSign = "entered by" Then
            MidDetails = "Entered By"
            MidSignature = Nothing
        ElseIf mdiform.MidSign = "approved by" Then
            MidDetails = "Approved By"
            MidSignature = Nothing
        Else
            Query1 = "SELECT `UserName`, `Designation`,`Department`, `Signature` FROM `" + mdiform.ClientID + "`.`Login` WHERE `ID` =@ID ;"
            Try
                cn1.Open()
                Dim cmd As New MySqlCommand(Query1, cn1)
                cmd.Parameters.AddWithValue("@ID", mdiform.MidSign.Replace("id", ""))
                read1 = cmd.ExecuteReader
                If read1.HasRows Then
                    Do While read1.Read()
                        MidDetails = Trim(read1("UserName")) + vbNewLine + Trim(read1("Designation")) + vbNewLine + Trim(read1("Department"))

                        If Not IsDBNull(read1("Signature")) Then
                            Dim barr() As Byte
                            barr = read1("Signature")
                            MidSignature = New MemoryStream(barr)
                        Else
                            MidSignature = Nothing
                        End If

                    Loop
                Else
                    MidDetails = ""
                    MidSignature = Nothing
                End If

                cn1.Close()
            Catch ex As MySqlException
                MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
            Finally
                cn1.Dispose()
            End Try
        End If

        'Right Signature
        If mdiform.RightSign = "approved" Then
            ' The right slot writes TechDetails and TechSign. Any of the same setting values can
            ' fill it, not only the bill's technician.
            Query1 = "SELECT `UserName`, `Designation`,`Department`, `Signature` FROM `" + mdiform.ClientID + "`.`Login` WHERE `ID` =(Select `Tech` From `" + mdiform.ClientID + "`.`Bill` WHERE `BillNo`=@BillNo) ;"
            Try
                cn1.Open()
                Dim cmd As New MySqlCommand(Query1, cn1)
                cmd.Parameters.AddWithValue("@BillNo", TxtSid.Text)
                read1 = cmd.ExecuteReader
                If read1.HasRows Then
                    Do While read1.Read()
                        TechDetails = Trim(read1("UserName")) + vbNewLine + Trim(read1("Designation")) + vbNewLine + Trim(read1("Department"))

                        If Not IsDBNull(read1("Signature")) Then
                            Dim barr() As Byte
                            barr = read1("Signature")
                            TechSign = New MemoryStream(barr)
                        Else
                            TechSign = Nothing
                        End If

                    Loop
                Else
                    TechDetails = ""
                    TechSign = Nothing
                End If

                cn1.Close()
            Catch ex As MySqlException
                MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
            Finally
                cn1.Dispose()
            End Try
        ElseIf mdiform.RightSign = "nil" Then
            TechDetails = ""
            TechSign = Nothing
        ElseIf mdiform.RightSign = "verified by" Then
            TechDetails = "Verified By"
            TechSign = Nothing
        ElseIf mdiform.RightSign = "checked by" Then
            TechDetails = "Checked By"
            TechSign = Nothing
        ElseIf mdiform.RightSign = "entered by" Then
            TechDetails = "Entered By"
            TechSign = Nothing
        ElseIf mdiform.RightSign = "approved by" Then
            TechDetails = "Approved By"
            TechSign = Nothing
        Else
            Query1 = "SELECT `UserName`, `Designation`,`Department`, `Signature` FROM `" + mdiform.ClientID + "`.`Login` WHERE `ID` =@ID ;"
            Try
                cn1.Open()
                Dim cmd As New MySqlCommand(Query1, cn1)
                cmd.Parameters.AddWithValue("@ID", mdiform.RightSign.Replace("id", ""))
                read1 = cmd.ExecuteReader
                If read1.HasRows Then
                    Do While read1.Read()
                        TechDetails = Trim(read1("UserName")) + vbNewLine + Trim(read1("Designation")) + vbNewLine + Trim(read1("Department"))

                        If Not IsDBNull(read1("Signature")) Then
                            Dim barr() As Byte
                            barr = read1("Signature")
                            TechSign = New MemoryStream(barr)
                        Else
                            TechSign = Nothing
                        End If

                    Loop
                Else
                    TechDetails = ""
                    TechSign = Nothing
                End If

                cn1.Close()
            Catch ex As MySqlException
                MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
            Finally
                cn1.Dispose()
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Reads the header and footer images from the Client row with ID 'A01' in the client's schema.
    ''' On a MySqlException the user may press Retry, and the method then calls itself again,
    ''' repeating until the read succeeds or Cancel is chosen.
    ''' </summary>
    Private Sub SetHeaderNFooter()
        Query1 = "SELECT `Header`, `Footer` FROM `" + mdiform.ClientID + "`.`Client` WHERE `ID` ='A01';"
        Dim retry As Boolean = False
        Try
            cn1.Open()
            Dim cmd As New MySqlCommand(Query1, cn1)
            read1 = cmd.ExecuteReader
            If read1.HasRows Then
                Do While read1.Read()
                    ' Unlike the signature slots, a NULL image here does not clear the field, so a
                    ' stream from an earlier call stays.
                    If Not IsDBNull(read1("Header")) Then
                        Dim barr() As Byte
                        barr = read1("Header")
                        Header = New MemoryStream(barr)
                    End If
                    If Not IsDBNull(read1("Footer")) Then
                        Dim barr() As Byte
                        barr = read1("Footer")
                        Footer = New MemoryStream(barr)
                    End If
                Loop
            Else
                Header = Nothing
                Footer = Nothing
            End If

            cn1.Close()
        Catch ex As MySqlException
            If MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation) = DialogResult.Retry Then retry = True
        Finally
            cn1.Dispose()
        End Try
        ' The retry call comes after Finally, so each new attempt starts only after the previous
        ' attempt's cleanup.
        If retry Then SetHeaderNFooter()
    End Sub

    ''' <summary>
    ''' Fires on every change of TxtSid, including each typed character, and reloads everything for
    ''' the new text in this order.
    ''' </summary>
    Private Sub TxtSid_TextChanged(sender As Object, e As EventArgs) Handles TxtSid.TextChanged
        loadData(TxtSid.Text)
        SetCustomerDetails(TxtSid.Text)
        LoadResults(TxtSid.Text)
    End Sub

    ''' <summary>
    ''' Runs three queries in turn on cn: the bill row for customer ID, doctor and both dates; the
    ''' customer row for name, age and sex; and the technician's name and designation. Each reader
    ''' is closed before the next command runs, because a MySQL connection allows only one open
    ''' reader. If the bill row is missing, CustomerId keeps the value from an earlier bill and the
    ''' second query uses it.
    ''' </summary>
    Private Sub SetCustomerDetails(ByVal BillNo As String)
        ' The server formats both dates as day, short month name and four-digit year, followed by
        ' 12-hour time with AM/PM. The comparison below is therefore between these strings and
        ' only accurate to the minute.
        Query = "SELECT `CID`,`Doctor`, date_format(`Date`, _utf8'%d-%b-%Y   %h:%i %p') as Date, date_format(`RepDate`, _utf8'%d-%b-%Y   %h:%i %p') as RepDate FROM `" + mdiform.ClientID + "`.`Bill` WHERE (BillNO =@BillNo )"
        Try
            cn.Open()
            Dim cm As New MySqlCommand(Query, cn)
            cm.Parameters.AddWithValue("@BillNo", BillNo)
            read = cm.ExecuteReader
            If read.HasRows Then
                Do While read.Read
                    CustomerId = Trim(read.Item("CID"))
                    DoctorName = Trim(read.Item("Doctor"))
                    RegDate = Trim(read.Item("Date"))
                    ReportDate = Trim(read.Item("RepDate"))
                    If RegDate.ToString <> ReportDate.ToString Then
                        ' Assigning the string converts it to a Date using the current culture's
                        ' parsing.
                        RepDate.Value = ReportDate
                    Else
                        RepDate.Value = Now
                    End If

                Loop
            End If
            read.Close()
            Query = "SELECT * FROM `" + mdiform.ClientID + "`.`customer` WHERE (CID =@CID )"
            cm = New MySqlCommand(Query, cn)
            cm.Parameters.AddWithValue("@CID", CustomerId)
            read = cm.ExecuteReader
            If read.HasRows Then
                Do While read.Read
                    ' Title and Name are joined with one space only when Title is non-empty after
                    ' trimming.
                    If Trim(read.Item("Title")) = "" Then
                        CustomerName = Trim(read.Item("Name"))
                    Else
                        CustomerName = Trim(read.Item("Title")) + " " + Trim(read.Item("Name"))
                    End If
                    ' Age '34' gives '34 Yrs ' followed by the Month text, while Age '0' gives the
                    ' Month text alone.
                    If Trim(read.Item("Age")) <> "0" Then
                        cAge = Trim(read.Item("Age")) + " Yrs " + Trim(read.Item("Month"))
                    Else
                        cAge = Trim(read.Item("Month"))
                    End If
                    ' Only the text 'True' maps to Male; 'False', '0' or any other value gives
                    ' Female.
                    If Trim(read.Item("Sex")) = "True" Then
                        cSex = "Male"
                    Else
                        cSex = "Female"
                    End If
                Loop
            End If
            read.Close()
            ' It takes the first distinct technician on the bill's tests.
            Query = "SELECT `UserName`, `Designation`  from `" + mdiform.ClientID + "`.`login` where `Id`=(Select distinct `tech` FROM `" + mdiform.ClientID + "`.`tests` where `BillNo`=@BillNo limit 1)"
            cm = New MySqlCommand(Query, cn)
            cm.Parameters.AddWithValue("@BillNo", BillNo)
            read = cm.ExecuteReader
            If read.HasRows Then
                Do While read.Read

                    TechName = Trim(read.Item("UserName"))
                    Designation = Trim(read.Item("Designation"))

                Loop
            End If
            ' Close also ends the third reader, which is not closed on its own.
            cn.Close()
        Catch ex As MySqlException
            MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try

    End Sub


    ''' <summary>
    ''' Reset before every pass, so each preview or print counts pages from 0 and the preview
    ''' reopens at the first page.
    ''' </summary>
    Private Sub PrintDocument1_BeginPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.BeginPrint
        PageNumber = 0
        PrintPreviewControl1.StartPage = 0
    End Sub

    Private Sub PrintDocument1_EndPrint(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintEventArgs) Handles PrintDocument1.EndPrint
        'count page number
        If TotalPages < PageNumber Then
            TotalPages = PageNumber
            lblPages.Text = "Page " & PrintPreviewControl1.StartPage + 1 & " of " & TotalPages & " Pages"
        End If
        ' Mono's preview leaves its own controller on the document; once the pass is over the
        ' printer's is put back, so PRINT, Print This Page and the PDF export reach the printer.
        BeginInvoke(Sub() PrintDocument1.PrintController = New StandardPrintController)
    End Sub
    
End Class
