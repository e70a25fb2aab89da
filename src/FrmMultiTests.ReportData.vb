' Loads lab report data from MySQL into this form: the Get button copies analyser results into the
' grid, and the other methods fill form-level fields with bill and customer details, header and
' footer images, and the technician's signature. Each method opens a shared connection (cn or cn1)
' and runs parameterised queries against the schema named by mdiform.ClientID. It then disposes
' that connection in Finally. Query/read and Query1/read1 are shared, so a reader must be closed
' before the next command runs on the same connection. A MySqlException shows a message box, and
' only SetHeaderNFooter acts on Retry.
Imports MySql.Data.MySqlClient
Partial Public Class FrmMultiTests
    Inherits System.Windows.Forms.Form

    Private Sub btnGet_Click(sender As Object, e As EventArgs) Handles btnGet.Click
        Try
            ' The connection is opened once for all rows, so each row's reader is closed before
            ' the next row's command, since a MySQL connection allows one open reader at a time.
            cn.Open()
            For Each Row As Object In DGW1.Rows
                ' Cell 9 holds the test ID. Rows whose ID maps to no analyser code are skipped,
                ' and the query filters on that code.
                Dim str As String = mdiform.GetTestCode(Row.Cells(9).value)
                If str <> "" Then
                    ' Rows are ordered by ID descending, so the newest analyser entry comes first.
                    ' For stored values "", "5.2" and "4.9" in that order, the cell gets 5.2.
                    Query = "SELECT `Value` FROM " & mdiform.ClientID & ".analyzer  where BillNo = @BillNo  and `TestCode`=@TestCode Order By `ID` Desc ;"
                    Dim cmd As New MySqlCommand(Query, cn)
                    ' Cell 10 supplies the bill number that pairs with the test code.
                    cmd.Parameters.AddWithValue("@BillNo", Convert.ToString(Row.Cells(10).value))
                    cmd.Parameters.AddWithValue("@TestCode", str)
                    read = cmd.ExecuteReader
                    If read.HasRows Then
                        While (read.Read)
                            If Trim(read("Value")) <> "" Then
                                ' Column 3 receives the result; if every value is blank or none
                                ' exists, the cell keeps its current content.
                                Row.cells(3).value = Trim(read("Value"))
                                Exit While
                            End If
                        End While
                    End If
                    read.Close()
                End If
            Next
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
    End Sub
    '''''''''''''Get Customer Details '''''''''
    Private Sub SetCustomerDetails(BillNo As String)
        ' Both dates come back as text formatted as day, abbreviated month and year, followed by a
        ' 12-hour time with AM/PM.
        Query = "SELECT `CID`,`Doctor`, date_format(`Date`, _utf8'%d-%b-%Y   %h:%i %p') as Date, date_format(`RepDate`, _utf8'%d-%b-%Y   %h:%i %p') as RepDate FROM `" & mdiform.ClientID & "`.`Bill` WHERE (BillNO =@BillNo )"
        Try
            cn.Open()
            Dim cmd As New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@BillNo", BillNo)
            read = cmd.ExecuteReader
            If read.HasRows Then
                ' If several bill rows matched, the values from the last row read remain.
                While (read.Read)
                    CustomerId = Trim(read("CID"))
                    DoctorName = Trim(read("Doctor"))
                    RegDate = Trim(read("Date"))
                    ReportDate = Trim(read("RepDate"))
                End While
            End If
            read.Close()
            ' This lookup depends on CustomerId from the bill query; if no bill matched,
            ' CustomerId keeps whatever value it already held.
            Query = "SELECT * FROM `" & mdiform.ClientID & "`.`customer` WHERE (CID =@CID )"
            cmd = New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@CID", CustomerId)
            read = cmd.ExecuteReader
            If read.HasRows Then
                While (read.Read)
                    ' Title and Name are joined with no separator.
                    CustomerName = Trim(read("Title")) & Trim(read("Name"))
                    LabName = Trim(read("Location"))
                    RefNum = Trim(read("Whatsapp"))
                    ' An Age of "0" shows only the Month column. Otherwise Age "34" with Month "2"
                    ' gives "34 Yrs 2".
                    If Trim(read("Age")) <> "0" Then
                        cAge = Trim(read("Age")) & " Yrs " & Trim(read("Month"))
                    Else
                        cAge = Trim(read("Month"))
                    End If
                    ' Only the text "True" maps to Male; any other value, including "False", gives
                    ' Female.
                    If Trim(read("Sex")) = "True" Then
                        cSex = "Male"
                    Else
                        cSex = "Female"
                    End If
                End While
            End If
            read.Close()
            'Get Lab Technician Details
            Query = "SELECT `UserName`, `Designation`  from `labsoft_out`.`login` where `Id` IN (Select distinct `tech` FROM labsoft_out.tests where `BillNo`=@BillNo)"
            cmd = New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@BillNo", ThisBillNo)
            read = cmd.ExecuteReader
            If (read.HasRows) Then
                While (read.Read)
                    TechName = Trim(read("UserName"))
                    Designation = Trim(read("Designation"))
                End While
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
    End Sub
    ''''''''''''''Set Header And Footer '''''''''''''''''''''
    Private Sub SetHeaderNFooter()
        ' Header and footer always come from the Client row whose ID is 'A01'.
        Query1 = "SELECT `Header`, `Footer` FROM `" & mdiform.ClientID & "`.`Client` WHERE `ID` ='A01';"
        Dim retry As Boolean = False
        Try
            cn1.Open()
            Dim cmd As New MySqlCommand(Query1, cn1)
            read1 = cmd.ExecuteReader
            ''''''''''''''''Use this bytes array and show it what  ever you need to show
            If (read1.HasRows) Then
                While (read1.Read)
                    ' A null column leaves the existing stream unchanged, whereas finding no row
                    ' clears both streams.
                    If Not IsDBNull(read1("Header")) Then
                        Dim bytes() As Byte = read1("Header")
                        Header = New System.IO.MemoryStream(bytes)
                    End If
                    If Not IsDBNull(read1("Footer")) Then
                        Dim bytes() As Byte = read1("Footer")
                        Footer = New System.IO.MemoryStream(bytes)
                    End If
                End While
            Else
                Header = Nothing
                Footer = Nothing
            End If
            cn1.Close()
        Catch myerror As MySqlException
            ' Choosing Retry only sets a flag, so Finally disposes cn1 before the whole method is
            ' run again below.
            If MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning) = DialogResult.Retry Then retry = True
        Finally
            cn1.Dispose()
        End Try
        ' Each repeated failure where the user chooses Retry calls the method again; choosing
        ' Cancel ends the attempts.
        If retry Then SetHeaderNFooter()
    End Sub
    ''''''''''''''Get Technician Sign'''''''''''''''''''''
    Private Sub SetSignDetails()
        ' The subquery takes the technician from the bill's Tech column. If no bill or login row
        ' matches, the Else branch clears both fields.
        Query1 = "SELECT `UserName`, `Designation`, `Signature` FROM `" & mdiform.ClientID & "`.`Login` WHERE `ID` =(Select `Tech` From `" & mdiform.ClientID & "`.`Bill` WHERE `BillNo`=@BillNo) ;"
        Try
            cn1.Open()
            Dim cmd As New MySqlCommand(Query1, cn1)
            cmd.Parameters.AddWithValue("@BillNo", ThisBillNo)
            read1 = cmd.ExecuteReader
            If (read1.HasRows) Then
                While (read1.Read)
                    ' Name and designation are placed on separate lines.
                    TechDetails = Trim(read1("UserName")) & vbNewLine & Trim(read1("Designation"))
                    If Not IsDBNull(read1("Signature")) Then
                        Dim bytes() As Byte = read1("Signature")
                        TechSign = New System.IO.MemoryStream(bytes)
                    Else
                        TechSign = Nothing
                    End If
                End While
            Else
                TechDetails = ""
                TechSign = Nothing
            End If
            cn1.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn1.Dispose()
        End Try
    End Sub
End Class
