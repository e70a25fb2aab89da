' Copies one bill's lab results from the local MySQL schemas into the web database in four stages:
' CBC analyzer values, general test rows, the bill header and the bill's customer. Each stage
' reads with cn1 and read1 and writes through cnWeb, keyed by the bill number in TxtSid. The
' shared UploadStatus flag chains the stages: the bill stage runs only if UploadStatus is True
' after the test stage and no CBC insert failed, and the customer stage runs only if the bill
' write succeeded. When the customer write also succeeds, the bill is passed to UpdateBill with
' "9" and the views are refreshed. Progress and errors are written to mdiform.UploadStatus
' throughout.
Imports MySql.Data.MySqlClient
Imports System.Drawing.Printing
Imports PdfSharp
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing
Imports System.Net.Mail
Imports System.Security
Imports Spire.Barcode
Imports OfficeOpenXml

Partial Public Class tech
    Inherits Form

    ''' <summary>
    ''' Runs every stage in order on the UI thread, showing StatusPanel and LblUpload while it
    ''' works. Nothing is returned; the outcome is left in UploadStatus and in the status text.
    ''' </summary>
    Private Sub UpLoadResult()
        StatusPanel.Visible = True
        LblUpload.Visible = True
        Dim cmdWeb As New MySqlCommand
        Dim cmdWeb2 As New MySqlCommand
        ' Set when a CBC insert affects no rows or the test stage throws a MySqlException. It is
        ' checked after the test stage because UploadStatus only reflects the last row written, so
        ' a later successful row could otherwise hide an earlier failure.
        Dim StageFailed As Boolean = False
        mdiform.UploadStatus.Text = "Uploading Reports of BillNo: " & TxtSid.Text
        ' The CBC stage is skipped entirely when CheckCBCBill returns False; the test stage below
        ' runs either way.
        If CheckCBCBill() = True Then
            Try
                cn1.Open()
                ' The subquery maps the bill number to a sysmex sample ID, with limit 1 picking a
                ' single sample if several share the SID. If no sample matches, the subquery
                ' yields NULL and no rows come back. Rows arrive in ascending Order.
                Query1 = "SELECT `SID`,`ID`,`Value`,`Unit`,`NormalRange` ,`TestCode` ,`TestName`, `Order`  FROM mindray.tests where SID=(Select ID from sysmex.sample where Sample.SID=@SID limit 1)  Order by `Order` Asc;"
                Dim cmd1 As New MySqlCommand(Query1, cn1)
                cmd1.Parameters.AddWithValue("@SID", TxtSid.Text)
                read1 = cmd1.ExecuteReader
                ' The web rows are deleted only when local rows exist, so a bill with no CBC
                ' results leaves any earlier web copy untouched.
                If read1.HasRows Then
                    Try
                        cnWeb.Open()
                        ' Removing every web CBC row for the bill before inserting makes a
                        ' re-upload replace the set rather than add duplicates.
                        QueryWeb = "DELETE FROM `weblab_db`.`cbc-sysmex` WHERE `BillNo`=@BillNo"
                        cmdWeb2 = New MySqlCommand(QueryWeb, cnWeb)
                        cmdWeb2.Parameters.AddWithValue("@BillNo", TxtSid.Text)
                        cmdWeb2.ExecuteNonQuery()
                        While read1.Read
                            ' These codes are uploaded whenever the value is a non-empty string,
                            ' while every other code needs a non-zero numeric value. For example,
                            ' "0.0" is kept for WBC-G, but for any other code Val("0.0") is 0 and
                            ' the row is skipped.
                            If read1("TestCode") = "WBC-G" Or read1("TestCode") = "RBC-G" Or read1("TestCode") = "PLT-G" Or read1("TestCode") = "PLTD1" Or read1("TestCode") = "PLTD2" Or read1("TestCode") = "RBCD1" Or read1("TestCode") = "WBCD1" Or read1("TestCode") = "WBCD2" Or read1("TestCode") = "WBCD3" Or read1("TestCode") = "TD1" Or read1("TestCode") = "TD2" Then
                                If read1("Value") <> "" Then
                                    QueryWeb = "INSERT INTO `weblab_db`.`cbc-sysmex` (`BillNo`,`TestCode`,`TestName`, `Value`,`Unit`,`NormalRange`,`Order`"
                                    QueryWeb = QueryWeb & ") VALUES(@BillNo,@TestCode,@TestName,@Value,@Unit,@NormalRange,@Order)"
                                    cmdWeb = New MySqlCommand(QueryWeb, cnWeb)
                                    cmdWeb.Parameters.AddWithValue("@BillNo", TxtSid.Text)
                                    cmdWeb.Parameters.AddWithValue("@TestCode", Convert.ToString(read1("TestCode")))
                                    cmdWeb.Parameters.AddWithValue("@TestName", Convert.ToString(read1("TestName")))
                                    cmdWeb.Parameters.AddWithValue("@Value", Convert.ToString(read1("Value")))
                                    cmdWeb.Parameters.AddWithValue("@Unit", Convert.ToString(read1("Unit")))
                                    cmdWeb.Parameters.AddWithValue("@NormalRange", Convert.ToString(read1("NormalRange")))
                                    cmdWeb.Parameters.AddWithValue("@Order", Convert.ToString(read1("Order")))
                                    ' ExecuteNonQuery returns the number of rows affected, so a
                                    ' count of zero is treated as a failed insert.
                                    Dim intu As Integer = cmdWeb.ExecuteNonQuery
                                    If intu > 0 Then
                                        UploadStatus = True
                                        mdiform.UploadStatus.Text = "Successfully Uploaded CBC Reports of BillNo: " & TxtSid.Text
                                    Else
                                        mdiform.UploadStatus.Text = "Error Uploading CBC Reports of BillNo: " & TxtSid.Text
                                        UploadStatus = False
                                        StageFailed = True
                                    End If
                                End If
                            Else
                                ' Val reads only the leading numeric part of the text, so a value
                                ' that is empty, zero or starts with letters gives 0 and the row
                                ' is not uploaded.
                                If Val(read1("Value")) <> 0 Then
                                    QueryWeb = "INSERT INTO `weblab_db`.`cbc-sysmex` (`BillNo`,`TestCode`,`TestName`, `Value`,`Unit`,`NormalRange`,`Order`"
                                    QueryWeb = QueryWeb & ") VALUES(@BillNo,@TestCode,@TestName,@Value,@Unit,@NormalRange,@Order)"
                                    cmdWeb = New MySqlCommand(QueryWeb, cnWeb)
                                    cmdWeb.Parameters.AddWithValue("@BillNo", TxtSid.Text)
                                    cmdWeb.Parameters.AddWithValue("@TestCode", Convert.ToString(read1("TestCode")))
                                    cmdWeb.Parameters.AddWithValue("@TestName", Convert.ToString(read1("TestName")))
                                    cmdWeb.Parameters.AddWithValue("@Value", Convert.ToString(read1("Value")))
                                    cmdWeb.Parameters.AddWithValue("@Unit", Convert.ToString(read1("Unit")))
                                    cmdWeb.Parameters.AddWithValue("@NormalRange", Convert.ToString(read1("NormalRange")))
                                    cmdWeb.Parameters.AddWithValue("@Order", Convert.ToString(read1("Order")))
                                    Dim intu As Integer = cmdWeb.ExecuteNonQuery
                                    If intu > 0 Then
                                        UploadStatus = True
                                        mdiform.UploadStatus.Text = "Successfully Uploaded CBC Reports of BillNo: " & TxtSid.Text
                                    Else
                                        mdiform.UploadStatus.Text = "Error Uploading CBC Reports of BillNo: " & TxtSid.Text
                                        UploadStatus = False
                                        StageFailed = True
                                    End If
                                End If
                            End If
                        End While
                        ' The Finally block disposes cnWeb even when an exception skipped this
                        ' Close.
                        If True Then cnWeb.Close()
                    Catch myerror As MySqlException
                        MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
                    Finally
                        cnWeb.Dispose()
                    End Try
                End If
                ' The reader must be closed before cn1 is closed and the connection is reused by
                ' the next stage.
                read1.Close()
                cn1.Close()
            Catch myerror As MySqlException
                MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
            Finally
                cn1.Dispose()
            End Try
        End If

        'Read From Tests TAble
        Try
            cn1.Open()
            ' The test stage always runs, whatever the CBC stage did, and leaves UploadStatus as
            ' the input to the bill stage gate.
            Query1 = "Select * from labsoft.Tests where `BillNo`=@BillNo;"
            Dim cmd1 As New MySqlCommand(Query1, cn1)
            cmd1.Parameters.AddWithValue("@BillNo", TxtSid.Text)
            read1 = cmd1.ExecuteReader
            If read1.HasRows Then
                Try
                    cnWeb.Open()
                    ' Same replace pattern as the CBC stage: delete the bill's web test rows, then
                    ' insert every local row again.
                    QueryWeb = "DELETE FROM `weblab_db`.`tests` WHERE `BillNo`=@BillNo"
                    cmdWeb2 = New MySqlCommand(QueryWeb, cnWeb)
                    cmdWeb2.Parameters.AddWithValue("@BillNo", TxtSid.Text)
                    cmdWeb2.ExecuteNonQuery()
                    While read1.Read
                        ' Rows whose Next column holds "HideThis" are left out of the web copy but
                        ' do not count as failures.
                        If read1("Next") <> "HideThis" Then
                            QueryWeb = "INSERT INTO `weblab_db`.`tests` (`BillNo`,`TestID`,`Value`, `Unit`,`Range`,`Order`,`Next`, `Tech`,`Rate`,`TestName`,`Section`,`Methord`,`Comments`)"
                            QueryWeb = QueryWeb & "VALUES(@BillNo,@TestId,@Value,@Unit,@Range,@Order"
                            QueryWeb = QueryWeb & ",@Next,@Tech,@Rate,@TestName,@Section,@Methord,@Comments)"
                            cmdWeb = New MySqlCommand(QueryWeb, cnWeb)
                            ' BillNo comes from the row here; it equals TxtSid because the local
                            ' query filtered on it.
                            cmdWeb.Parameters.AddWithValue("@BillNo", Convert.ToString(read1("BillNo")))
                            cmdWeb.Parameters.AddWithValue("@TestId", Convert.ToString(read1("TestId")))
                            cmdWeb.Parameters.AddWithValue("@Value", Convert.ToString(read1("Value")))
                            cmdWeb.Parameters.AddWithValue("@Unit", Convert.ToString(read1("Unit")))
                            cmdWeb.Parameters.AddWithValue("@Range", Convert.ToString(read1("Range")))
                            cmdWeb.Parameters.AddWithValue("@Order", Convert.ToString(read1("Order")))
                            cmdWeb.Parameters.AddWithValue("@Next", Convert.ToString(read1("Next")))
                            cmdWeb.Parameters.AddWithValue("@Tech", Convert.ToString(read1("Tech")))
                            cmdWeb.Parameters.AddWithValue("@Rate", Convert.ToString(read1("Rate")))
                            cmdWeb.Parameters.AddWithValue("@TestName", Convert.ToString(read1("TestName")))
                            cmdWeb.Parameters.AddWithValue("@Section", Convert.ToString(read1("Section")))
                            cmdWeb.Parameters.AddWithValue("@Methord", Convert.ToString(read1("Methord")))
                            cmdWeb.Parameters.AddWithValue("@Comments", Convert.ToString(read1("Comments")))
                            Dim intu As Integer = cmdWeb.ExecuteNonQuery
                            ' A zero-row insert sets UploadStatus False but does not set
                            ' StageFailed, so a later successful row in this loop sets
                            ' UploadStatus True again.
                            If intu > 0 Then
                                UploadStatus = True
                                mdiform.UploadStatus.Text = "Successfully Uploaded Test Reports of BillNo: " & TxtSid.Text
                            Else
                                mdiform.UploadStatus.Text = "Error Uploading Test Reports of BillNo: " & TxtSid.Text
                                UploadStatus = False
                            End If
                        End If
                    End While
                    If True Then cnWeb.Close()
                Catch myerror As MySqlException
                    ' Only a database exception in the web part of this stage marks the whole
                    ' upload as failed.
                    StageFailed = True
                    MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.OK, MessageBoxIcon.Warning)
                Finally
                    cnWeb.Dispose()
                End Try
            End If
            read1.Close()
            cn1.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn1.Dispose()
        End Try
        'Read From Bill Table
        If StageFailed Then UploadStatus = False
        ' Reached only when the test stage left UploadStatus True and StageFailed was never set.
        If UploadStatus = True Then
            ' Cleared first so that only a successful bill write in this stage can set it True
            ' again.
            UploadStatus = False
            mdiform.UploadStatus.Text = "Uploading Bill Details of : " & TxtSid.Text
            Try
                cn1.Open()
                Query1 = "Select * from labsoft.Bill where `BillNo`=@BillNo;"
                Dim cmd1 As New MySqlCommand(Query1, cn1)
                cmd1.Parameters.AddWithValue("@BillNo", TxtSid.Text)
                read1 = cmd1.ExecuteReader
                If read1.HasRows Then
                    Try
                        ' Only the first local bill row is used.
                        read1.Read()
                        cnWeb.Open()
                        ' This existence check picks between an UPDATE and an INSERT, giving a
                        ' two-statement upsert keyed on BillNo.
                        QueryWeb = "Select `BillNo` From `weblab_db`.`bill` WHERE `BillNo`=@BillNo"
                        cmdWeb = New MySqlCommand(QueryWeb, cnWeb)
                        cmdWeb.Parameters.AddWithValue("@BillNo", TxtSid.Text)
                        readWeb = cmdWeb.ExecuteReader
                        If readWeb.HasRows Then
                            QueryWeb = "Update `weblab_db`.`bill` Set `cID`=@cID, `Date`=@Date, `RepDate`=@RepDate, `Doctor`=@Doctor,`Tech`=@Tech Where `BillNo`=@BillNo;"
                        Else
                            QueryWeb = "INSERT INTO `weblab_db`.`bill` (`BillNo`,`cID`,`Date`,`RepDate`, `Doctor`,`Tech`)"
                            QueryWeb = QueryWeb & "VALUES(@BillNo,@cID,@Date,@RepDate,@Doctor,@Tech)"
                        End If
                        ' A MySQL connection allows only one open reader at a time, so readWeb
                        ' must be closed before the next command runs on cnWeb.
                        readWeb.Close()
                        cmdWeb = New MySqlCommand(QueryWeb, cnWeb)
                        ' readWeb is always closed at this point, so the branch depends only on
                        ' whether the UPDATE text was chosen. Both branches bind the same bill
                        ' number, either from TxtSid or from the local row.
                        If readWeb.IsClosed AndAlso QueryWeb.StartsWith("Update") Then
                            cmdWeb.Parameters.AddWithValue("@BillNo", TxtSid.Text)
                        Else
                            cmdWeb.Parameters.AddWithValue("@BillNo", Convert.ToString(read1("BillNo")))
                        End If
                        cmdWeb.Parameters.AddWithValue("@cID", Convert.ToString(read1("cID")))
                        ' Both dates are sent as text with a four-digit year and a 24-hour clock,
                        ' the layout MySQL accepts for DATETIME values.
                        cmdWeb.Parameters.AddWithValue("@Date", Format(read1("Date"), "yyyy-MM-dd HH:mm:ss"))
                        cmdWeb.Parameters.AddWithValue("@RepDate", Format(read1("RepDate"), "yyyy-MM-dd HH:mm:ss"))
                        cmdWeb.Parameters.AddWithValue("@Doctor", Convert.ToString(read1("Doctor")))
                        cmdWeb.Parameters.AddWithValue("@Tech", Convert.ToString(read1("Tech")))
                        Dim intu As Integer = cmdWeb.ExecuteNonQuery
                        If intu > 0 Then
                            UploadStatus = True
                            mdiform.UploadStatus.Text = "Successfully Uploaded Results of Bill Number : " & TxtSid.Text
                        Else
                            mdiform.UploadStatus.Text = "Error Uploading Bill Details of : " & TxtSid.Text
                            UploadStatus = False
                        End If
                        readWeb.Close()
                        If True Then cnWeb.Close()
                        ' read1 is closed inside this block, so it stays open if an exception is
                        ' thrown earlier in the block.
                        read1.Close()
                    Catch myerror As MySqlException
                        MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
                    Finally
                        cnWeb.Dispose()
                    End Try
                End If
                cn1.Close()
            Catch myerror As MySqlException
                MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
            Finally
                cn1.Dispose()
            End Try
        Else
            ' Shown when the test stage did not leave UploadStatus True or a CBC insert failed;
            ' UploadStatus stays False, so the customer stage is skipped too.
            MsgBox("Error Uploading Reports" & vbNewLine & "Please Retry Uploading Results of BillNo: " & TxtSid.Text)
        End If
        'Update Customer
        If UploadStatus = True Then
            ' Cleared so that only a successful customer write can let the final step run.
            UploadStatus = False
            mdiform.UploadStatus.Text = "Uploading Customer Details of : " & TxtSid.Text
            Try
                cn1.Open()
                ' The customer is found through the bill's cID. If the bill row is missing, the
                ' subquery yields NULL, nothing is read and UploadStatus stays False.
                Query1 = "SELECT * FROM labsoft.customer where `cID`=(Select `cID` from labsoft.Bill where `BillNo`=@BillNo);"
                Dim cmd1 As New MySqlCommand(Query1, cn1)
                cmd1.Parameters.AddWithValue("@BillNo", TxtSid.Text)
                read1 = cmd1.ExecuteReader
                If read1.HasRows Then
                    ' cnWeb is opened and closed once for each customer row read.
                    While read1.Read()
                        Try
                            cnWeb.Open()
                            QueryWeb = "Select `cID` From `weblab_db`.`customer` WHERE `cID`=@cID"
                            cmdWeb = New MySqlCommand(QueryWeb, cnWeb)
                            cmdWeb.Parameters.AddWithValue("@cID", Str(read1("cID")))
                            readWeb = cmdWeb.ExecuteReader
                            If readWeb.HasRows Then
                                ' Same upsert pattern as the bill stage: an existing web cID is
                                ' updated in place, otherwise a new row is inserted with the same
                                ' fields.
                                QueryWeb = "Update `weblab_db`.`customer` Set `Name`=@Name, `Age`=@Age, `Month`=@Month"
                                QueryWeb = QueryWeb & ", `Sex`=@Sex, `Phone`=@Phone, `WhatsApp`=@WhatsApp, `Email`=@Email"
                                QueryWeb = QueryWeb & ", `Location`=@Location, `Date`=@Date, `Password`=@Password, `Title`=@Title"
                                QueryWeb = QueryWeb & ", `Referrer`=@Referrer Where `cID`=@cID;"
                            Else
                                QueryWeb = "INSERT INTO `weblab_db`.`customer` (`cID`, `Name`, `Age`, `Month`, `Sex`, `Phone`, `WhatsApp`, `Email`, `Location`, `Date`, `Password` ,`Title` ,`Referrer`)"
                                QueryWeb = QueryWeb & "VALUES(@cID,@Name,@Age,@Month,@Sex,@Phone"
                                QueryWeb = QueryWeb & ",@WhatsApp,@Email,@Location,@Date"
                                QueryWeb = QueryWeb & ",@Password,@Title,@Referrer)"
                            End If
                            readWeb.Close()
                            cmdWeb = New MySqlCommand(QueryWeb, cnWeb)
                            cmdWeb.Parameters.AddWithValue("@cID", Convert.ToString(read1("cID")))
                            cmdWeb.Parameters.AddWithValue("@Name", Convert.ToString(read1("Name")))
                            cmdWeb.Parameters.AddWithValue("@Age", Convert.ToString(read1("Age")))
                            cmdWeb.Parameters.AddWithValue("@Month", Convert.ToString(read1("Month")))
                            cmdWeb.Parameters.AddWithValue("@Sex", Convert.ToString(read1("Sex")))
                            cmdWeb.Parameters.AddWithValue("@Phone", Convert.ToString(read1("Phone")))
                            cmdWeb.Parameters.AddWithValue("@WhatsApp", Convert.ToString(read1("WhatsApp")))
                            cmdWeb.Parameters.AddWithValue("@Email", Convert.ToString(read1("Email")))
                            cmdWeb.Parameters.AddWithValue("@Location", Convert.ToString(read1("Location")))
                            ' Formatted the same way as the bill dates so MySQL can parse it.
                            cmdWeb.Parameters.AddWithValue("@Date", Format(read1("Date"), "yyyy-MM-dd HH:mm:ss"))
                            cmdWeb.Parameters.AddWithValue("@Password", Convert.ToString(read1("Password")))
                            cmdWeb.Parameters.AddWithValue("@Title", Convert.ToString(read1("Title")))
                            cmdWeb.Parameters.AddWithValue("@Referrer", Convert.ToString(read1("Referrer")))
                            Dim intu As Integer = cmdWeb.ExecuteNonQuery
                            ' With more than one matching row, only the last write decides
                            ' UploadStatus.
                            If intu > 0 Then
                                UploadStatus = True
                                mdiform.UploadStatus.Text = "Successfully Uploaded Customer Details of : " & TxtSid.Text
                            Else
                                mdiform.UploadStatus.Text = "Error Uploading Customer Details of : " & TxtSid.Text
                                UploadStatus = False
                            End If
                            readWeb.Close()
                            If True Then cnWeb.Close()
                        Catch myerror As MySqlException
                            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
                        Finally
                            cnWeb.Dispose()
                        End Try
                    End While
                End If
                cn1.Close()
            Catch myerror As MySqlException
                MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
            Finally
                cn1.Dispose()
            End Try
        Else
            ' When the bill stage was skipped, this message appears after the one shown there, so
            ' the user sees it twice.
            MsgBox("Error Uploading Reports" & vbNewLine & "Please Retry Uploading Results of BillNo: " & TxtSid.Text)
        End If
        ' True only when the customer write, and so the bill write before it, succeeded.
        If UploadStatus = True Then
            mdiform.UploadStatus.Text = "Successfully Uploaded Bill Details of : " & TxtSid.Text

            ' The bill is passed to UpdateBill with "9" only after a full upload, then LoadStatus
            ' and PopulateTree refresh the views.
            UpdateBill(TxtSid.Text, "9")
            LoadStatus()
            mdiform.PopulateTree()
        Else
            ' No bill update is made, so running the upload again repeats every stage, and the
            ' delete-then-insert steps keep that from duplicating rows.
            mdiform.UploadStatus.Text = "Error Uploading Results of BillNo : " & TxtSid.Text
        End If
        ' The progress indicators are hidden on both outcomes.
        LblUpload.Visible = False
        StatusPanel.Visible = False
        ' Runs on every outcome, so after a successful upload PopulateTree is called twice.
        mdiform.PopulateTree()
    End Sub
End Class
