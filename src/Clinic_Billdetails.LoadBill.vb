' Loads an existing clinic bill from MySQL into this form and keeps its totals current. When a
' bill number is entered, clear empties the screen, and loadCustomerData reads the bill's status
' and its customer. LoadBillTests then fills DGW1 with the billed items, LoadBillDetails fills the
' header fields and button states, and LoadPaymentDetails fills DgPAY with receipts, after which
' updateTotal and updateBalance recompute the figures. Every query shares the class-level Query,
' cn and read, opening cn and disposing it in Finally, so the loaders run strictly one after
' another. The schema name from mdiform.ClientID is concatenated into each query, and the values
' go in as parameters.
Imports System.Drawing.Printing
Imports System.Data.OleDb
Imports MySql.Data.MySqlClient

Partial Public Class Clinic_Billdetails
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills the DgwTests pick list with clinic items whose Name contains the given text, since it
    ''' is wrapped in % for LIKE, and whose Rate is not '0.00'. Empty text therefore matches every
    ''' priced item. Each row holds the ID, the name and the formatted rate.
    ''' </summary>
    Private Sub SearchTestsNGroups(ByVal Name As String)

        Query = "SELECT * FROM `" & mdiform.ClientID & "`.`clinicitems` WHERE (`Name` like @Name and `Rate`<>'0.00' )"

        Try
            cn.Open()
            Dim command As MySqlCommand = New MySqlCommand(Query, cn)
            command.Parameters.AddWithValue("@Name", "%" & Name & "%")
            read = command.ExecuteReader
            If read.HasRows Then
                ' With more than six item rows in DGW1, the list is placed above TxtTests.
                ' Otherwise it opens directly below it.
                If DGW1.Rows.Count > 6 Then
                    DgwTests.Top = TxtTests.Top - DgwTests.Height
                    DgwTests.Left = TxtTests.Left
                Else
                    DgwTests.Top = TxtTests.Bottom
                    DgwTests.Left = TxtTests.Left
                End If

                DgwTests.Rows.Clear()

                While read.Read
                    raw = New String() {CStr(read("ID")), read("NAME"), FormatNumber((read("Rate")))}
                    DgwTests.Rows.Add(raw)
                End While

                ' The height is 23 px per row plus one extra row, capped at 138. For example, 3
                ' rows give 69, which is under 138, so the height is 92. Six rows give exactly
                ' 138, so the cap applies.
                If (DgwTests.Rows.Count * 23) < 138 Then
                    DgwTests.Height = ((DgwTests.Rows.Count + 1) * 23)
                Else
                    DgwTests.Height = 138
                End If

                DgwTests.Visible = True
                DgwTests.ClearSelection()
            Else
                ' When nothing matches, the list is hidden and its old rows stay in place.
                DgwTests.Visible = False
            End If 'has rows
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, _
           "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' Stores the laser-print checkbox state in user settings when the form closes, so the Load
    ''' handler can restore it next time.
    ''' </summary>
    Private Sub cBill_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        My.Settings.LaserPrint = PrnLaser.CheckState
        My.Settings.Save()
    End Sub

    Private Sub EditBill_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.MdiParent = mdiform
        Me.Left = 0
        Me.Top = 0

        PrnLaser.Checked = My.Settings.LaserPrint

        ' An AutoCBC value of "yes" leaves ChkCbc unchecked, and any other value checks it.
        If mdiform.AutoCBC = "yes" Then
            ChkCbc.Checked = False
        Else
            ChkCbc.Checked = True
        End If

        BtnBarcode.Visible = True
        If mdiform.BarcodePrinting = "no" Then BtnBarcode.Visible = False

        DgPAY.DefaultCellStyle.Font = New Font(DgPAY.DefaultCellStyle.Font.FontFamily, 9)
        DgPAY.ColumnHeadersDefaultCellStyle.Font = New Font(DgPAY.ColumnHeadersDefaultCellStyle.Font.FontFamily, 9)

        DGW1.DefaultCellStyle.Font = New Font(DGW1.DefaultCellStyle.Font.FontFamily, 9)
        DGW1.ColumnHeadersDefaultCellStyle.Font = New Font(DGW1.ColumnHeadersDefaultCellStyle.Font.FontFamily, 9)


        DgwTests.DefaultCellStyle.Font = New Font(DgwTests.DefaultCellStyle.Font.FontFamily, 9)
        DgwTests.ColumnHeadersDefaultCellStyle.Font = New Font(DgwTests.ColumnHeadersDefaultCellStyle.Font.FontFamily, 9)


        ' Feature levels "1", "2" and "3" enable progressively more of barcode, notes and btnTR,
        ' and other values leave the designer states. loadCustomerData later enables btnTR for any
        ' non-cancelled bill, whatever the level.
        If mdiform.Features = "1" Then
            BtnBarcode.Enabled = False
            txtNotes.Enabled = False
            btnTR.Enabled = False
        ElseIf mdiform.Features = "2" Then
            BtnBarcode.Enabled = False
            txtNotes.Enabled = False
            btnTR.Enabled = True
        ElseIf mdiform.Features = "3" Then
            BtnBarcode.Enabled = True
            txtNotes.Enabled = True
            btnTR.Enabled = True
        End If

        cbodr.AutoCompleteCustomSource = mdiform.AutoDr

        ' Runs the search once with empty text, which fills DgwTests with every priced item, and
        ' then hides it until typing starts.
        SearchTestsNGroups("")
        DgwTests.Visible = False

        ' Starts the payment grid with one row dated today, in dd-MM-yyyy format in column 0.
        ' clear removes this row when a bill is loaded.
        DgPAY.Rows.Add()

        DgPAY.Rows(0).Cells(0).Value = Format(Now, "dd-MM-yyyy")
    End Sub

    Private Sub TxtBill_KeyDown(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles TxtBill.KeyDown
        If e.KeyCode = Keys.Enter Then
            If Len(TxtBill.Text) > 0 Then
                clear()
                Dim loadCustomer As Boolean
                Dim loadTest As Boolean
                Dim loadBillDetails As Boolean
                Dim loadPaymentDetails As Boolean

                ' The customer lookup decides the rest. Items and payments load only when the bill
                ' row was found, while the details query always runs. newBill is cleared only when
                ' the details were found.
                loadCustomer = loadCustomerData(TxtBill.Text)
                If loadCustomer = True Then
                    loadTest = LoadBillTests(TxtBill.Text)
                End If

                loadBillDetails = Me.LoadBillDetails(TxtBill.Text)

                If loadBillDetails = True Then
                    newBill = False
                End If

                If loadCustomer = True Then
                    loadPaymentDetails = Me.LoadPaymentDetails(TxtBill.Text)
                End If

                ' Resetting the change flags makes a freshly loaded bill start out unchanged.
                TestChanged = False
                DiscountChanged = False
                PaymentChanged = False
            Else
                MsgBox("Bill Not Found, Please check the Bill Number")
            End If
        Else
            'No Code Proceed
        End If
    End Sub

    Private Sub TxtBill_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TxtBill.KeyPress
        ' Only digits and control keys such as Backspace are accepted as typed input.
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' The bill loads once the text holds a full six-digit bill number, so partial numbers typed on
    ''' the way are not looked up; Enter runs the same sequence again.
    ''' </summary>
    Private Sub TxtBill_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtBill.TextChanged
        ' The test is length above five, not equal to six. A seventh character therefore triggers
        ' a full reload as well.
        If Len(TxtBill.Text) > 5 Then
            clear()
            Dim loadCustomer As Boolean
            Dim loadTest As Boolean
            Dim loadBillDetails As Boolean
            Dim loadPaymentDetails As Boolean

            loadCustomer = loadCustomerData(TxtBill.Text)
            If loadCustomer = True Then
                loadTest = LoadBillTests(TxtBill.Text)
            End If

            loadBillDetails = Me.LoadBillDetails(TxtBill.Text)

            If loadBillDetails = True Then
                newBill = False
            End If

            If loadCustomer = True Then
                loadPaymentDetails = Me.LoadPaymentDetails(TxtBill.Text)
            End If

            TestChanged = False
            DiscountChanged = False
            PaymentChanged = False
        End If
    End Sub

    ''' <summary>
    ''' Runs two queries on one connection session. The first reads cID and Status from clinic_bill,
    ''' and a Status of "-1" marks a cancelled bill. A cancelled bill still counts as found, but
    ''' save, btnTR and remove are disabled. The second reads the customer row and, unless Features
    ''' is "1", the customer's outstanding balance. The method returns whether the bill row existed.
    ''' </summary>
    Public Function loadCustomerData(ByVal BillNumber As String) As Boolean
        Dim FoundCustomer As Boolean = False
        Dim CID As String = ""

        Query = "SELECT cID, Status FROM `" & mdiform.ClientID & "`.`clinic_bill` WHERE (BillNo like @BillNo )"

        Try
            cn.Open()
            Dim command As MySqlCommand = New MySqlCommand(Query, cn)
            command.Parameters.AddWithValue("@BillNo", BillNumber)
            read = command.ExecuteReader
            If read.HasRows Then
                ' If several bill rows match, the values from the last one read are kept.
                While read.Read
                    mdiform.BillStatus = Trim(read("Status"))
                    If mdiform.BillStatus <> "-1" Then
                        CID = Trim(read("cID"))
                        CancelledBill = False
                        FoundCustomer = True
                        BtnSave.Enabled = True
                        btnTR.Enabled = True
                        btnTRemove.Enabled = True
                    Else
                        CancelledBill = True
                        CID = Trim(read("cID"))
                        FoundCustomer = True
                        BtnSave.Enabled = False
                        btnTR.Enabled = False
                        btnTRemove.Enabled = False
                    End If
                End While
            Else
                ' For an unknown bill the status resets to "0" and False is returned. The customer
                ' query below still runs, with an empty CID.
                MsgBox("Bill Number Incorrect")
                Me.TxtBill.Text = BillNumber
                mdiform.BillStatus = "0"
                FoundCustomer = False
            End If
            cn.Close()
        Catch ex As MySqlException
            MessageBox.Show("Cannot connect to database: " & ex.Message, _
           "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try

        Dim AgeString As String
        Dim MonthString As String

        Query = "SELECT * FROM `" & mdiform.ClientID & "`.`customer` WHERE (CID like @CID )"

        Try
            cn.Open()
            Dim command As MySqlCommand = New MySqlCommand(Query, cn)
            command.Parameters.AddWithValue("@CID", CID)
            read = command.ExecuteReader
            If read.HasRows Then
                While read.Read
                    LblCid.Text = Trim(read("cID"))
                    lblPassword.Text = Mid(Trim(read("Password")), 1, 4)
                    LblPhone.Text = Trim(read("Phone"))
                    lblMail.Text = Trim(read("Email"))
                    LblName.Text = Trim(read("Title")) & Trim(read("NAME"))
                    ' A zero or non-numeric AGE drops the "Yrs" part. For example, AGE "5", Month
                    ' "3" and Sex true give "5Yrs 3/Male", while AGE "0" and Month "" give
                    ' "/Male".
                    If Val(Trim(read("AGE"))) <> 0 Then
                        AgeString = Trim(read("AGE")) & "Yrs"
                    Else
                        AgeString = ""
                    End If
                    If Trim(read("Month")) <> "" Then
                        MonthString = " " & Trim(read("Month"))
                    Else
                        MonthString = ""
                    End If
                    ' Ages of 10 or less, including a zero age, set IsChild. Nothing in this file
                    ' sets it back to False.
                    If Val(Trim(read("AGE"))) <= 10 Then IsChild = True
                    txtIP.Text = Trim(read("WhatsApp"))
                    ' The Sex field is converted to Boolean, where True means Male and anything
                    ' else means Female.
                    If (Trim(read("Sex"))) = True Then
                        LblAge.Text = AgeString & MonthString & "/Male"
                        IsFemale = False
                    Else
                        LblAge.Text = AgeString & MonthString & "/Female"
                        IsFemale = True
                    End If
                    lblLoc.Text = Trim(read("Location"))
                    ' The referrer fills the doctor box only for a new bill. LoadBillDetails then
                    ' overwrites cbodr with the bill's Doctor when it finds the bill.
                    If newBill Then cbodr.Text = Trim(read("Referrer"))
                End While
            End If
            read.Close()

            If mdiform.Features <> "1" Then
                ' Adds up the positive Balance of all the customer's receipts across every bill.
                ' ifnull makes the sum 0 when there are none, so exactly one row comes back.
                Query = "SELECT ifnull(sum(`Balance`),0) as `Balance` FROM `" & mdiform.ClientID & "`.`clinic_billreceipt` WHERE CID=@CID and `Balance` > 0;"

                Dim cmd1 As MySqlCommand = New MySqlCommand(Query, cn)
                cmd1.Parameters.AddWithValue("@CID", LblCid.Text)
                read = cmd1.ExecuteReader
                If read.HasRows Then
                    While read.Read

                        ' A total above zero, for example 150.00, shows the old-balance labels. A
                        ' total of zero hides them.
                        If Val(read("Balance")) > 0 Then
                            LblOldBalance.Text = read("Balance")
                            LblOldBalance.Visible = True
                            lblOBalance.Visible = True
                        Else
                            LblOldBalance.Text = ""
                            LblOldBalance.Visible = False
                            lblOBalance.Visible = False
                        End If

                    End While
                End If

            End If

            cn.Close()

        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, _
           "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
        Return FoundCustomer
    End Function

    ''' <summary>
    ''' Lists the bill's non-zero-rate items in DGW1 as ItemID, serial number, Name and Rate. The
    ''' serial number is the row count before each add plus one, giving 1, 2, 3 and so on. TxtTests
    ''' starts at its default position and is then moved after the last row by ReposTestText. The
    ''' method returns whether any item exists.
    ''' </summary>
    Private Function LoadBillTests(ByVal Bill As String) As Boolean
        Dim loadtest As Boolean = False

        Dim TestList As New List(Of String)
        Dim GroupList As New List(Of String)

        DGW1.Rows.Clear()
        TxtTests.Left = 72
        TxtTests.Top = 276


        Query = "SELECT `ItemID`,`Name`, `Rate` FROM `" & mdiform.ClientID & "`.`clinic_bill_items` WHERE (BillNo like @BillNo  and Rate <> '0')"
        Try
            cn.Open()
            Dim command As MySqlCommand = New MySqlCommand(Query, cn)
            command.Parameters.AddWithValue("@BillNo", Bill)
            read = command.ExecuteReader
            If read.HasRows Then
                While read.Read
                    DGW1.Rows.Add(Trim(read("ItemID")), DGW1.Rows.Count + 1, Trim(read("Name")), Trim(read("Rate")))
                End While
                loadtest = True

                If DGW1.Rows.Count = 0 Then
                    TxtTests.Left = 72
                    TxtTests.Top = 276
                Else
                    ReposTestText(DGW1.Rows(DGW1.Rows.Count - 1).Index)
                End If

                ' Puts the current cell on the rate column, index 3, of the last item row.
                DGW1.CurrentCell = DGW1.Rows(DGW1.Rows.count - 1).Cells(3)
            Else
                loadtest = False
            End If 'has rows
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, _
            "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
        Return loadtest
    End Function

    ''' <summary>
    ''' Reads the bill header into the date, discount, doctor and notes fields, and reads Status
    ''' again. The discount is shown with two decimals, so a stored 50 appears as "50.00". The
    ''' method returns whether the bill row exists.
    ''' </summary>
    Private Function LoadBillDetails(ByVal Bill As String) As Boolean

        Dim loaddetail As Boolean = False

        Query = "SELECT * FROM `" & mdiform.ClientID & "`.`clinic_bill` WHERE (BillNo like @BillNo )"

        Try
            cn.Open()
            Dim command As MySqlCommand = New MySqlCommand(Query, cn)
            command.Parameters.AddWithValue("@BillNo", Bill)
            read = command.ExecuteReader
            If read.HasRows Then
                While read.Read
                    LblDate.Text = Format(read("DATE"), "dd-MMM-yyyy hh:mm tt")
                    TxtDiscount.Text = FormatNumber(CDbl(Trim(read("Discount"))), 2)
                    cbodr.Text = Trim(read("Doctor"))
                    mdiform.BillStatus = Trim(read("STATUS"))
                    txtNotes.Text = Trim(read("Notes"))
                End While
                loaddetail = True
            Else
                loaddetail = False
            End If 'has rows
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, _
           "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try

        ' The discount stays editable whatever the bill's status.
        TxtDiscount.ReadOnly = False

        ' Status "9" locks save and remove. Otherwise they are re-enabled only for non-cancelled
        ' bills, so the lock that loadCustomerData sets for status "-1" is kept.
        If mdiform.BillStatus = "9" Then
            BtnSave.Enabled = False
            btnTRemove.Enabled = False
        Else
            If Not CancelledBill Then
                BtnSave.Enabled = True
                btnTRemove.Enabled = True
            End If

        End If

        Return loaddetail
    End Function

    ''' <summary>
    ''' Adds up column 3 (the rate) of every DGW1 row and shows the result with two decimals. For
    ''' example, 100 and 250.5 give "350.50". updateBalance then recomputes the figures that depend
    ''' on it.
    ''' </summary>
    Private Sub updateTotal()
        Dim total As Decimal

        For i As Integer = 0 To DGW1.Rows.Count - 1
            total = total + DGW1.Rows(i).Cells(3).Value
        Next
        TxtTotal.Text = FormatNumber(CDbl(Trim(Str(total))), 2)

        updateBalance()

    End Sub

    ''' <summary>
    ''' The payments are the Payment column of DgPAY; their sum is shown as the advance.
    ''' </summary>
    Private Sub updateBalance()
        Dim Paid, Discount, Total As Decimal
        For i As Integer = 0 To DgPAY.Rows.Count - 1
            ' Empty or non-numeric payment cells are skipped, so a blank new row adds nothing.
            If IsNumeric(DgPAY.Rows(i).Cells(1).Value) Then Paid += CDec(DgPAY.Rows(i).Cells(1).Value)
        Next
        If IsNumeric(TxtDiscount.Text) Then Discount = CDec(TxtDiscount.Text)
        If IsNumeric(TxtTotal.Text) Then Total = CDec(TxtTotal.Text)
        txtAdv.Text = FormatNumber(Paid, 2)
        ' For example, a total of 500, a discount of 50 and 300 paid give a grand total of 450.00
        ' and a balance of 150.00.
        Gtotal.Text = FormatNumber(Total - Discount, 2)
        TxtBalance.Text = FormatNumber(Total - Discount - Paid, 2)
    End Sub

    ''' <summary>
    ''' Empties the bill on screen before another one is loaded.
    ''' </summary>
    Private Sub clear()
        ' ActBillNumber is cleared here, and LoadPaymentDetails sets it again for the bill being
        ' loaded.
        ActBillNumber = ""
        LblCid.Text = ""
        LblName.Text = ""
        LblAge.Text = ""
        LblPhone.Text = ""
        lblMail.Text = ""
        lblLoc.Text = ""
        lblPassword.Text = ""
        LblDate.Text = ""
        LblOldBalance.Visible = False
        lblOBalance.Visible = False
        cbodr.Text = ""
        txtNotes.Text = ""
        DGW1.Rows.Clear()
        ' Both grids are emptied, including the dated row added at Load, and the discount is set
        ' to "0.00". After updateTotal runs, total, advance and balance all read 0.00.
        DgPAY.Rows.Clear()
        TxtDiscount.Text = "0.00"
        updateTotal()
    End Sub

    ''' <summary>
    ''' Lists the bill's receipts in DgPAY (one row per date) and recomputes the totals.
    ''' </summary>
    Private Function LoadPaymentDetails(ByVal Bill As String) As Boolean
        Dim loadpay As Boolean = False
        ' Records the bill number before querying, so it is set even when the bill has no
        ' receipts.
        ActBillNumber = Bill
        DgPAY.Rows.Clear()
        Query = "SELECT `Date`, `Recieved` FROM `" & mdiform.ClientID & "`.`clinic_billreceipt` WHERE `BillNo` = @BillNo order by `Date`"
        Try
            cn.Open()
            Dim command As MySqlCommand = New MySqlCommand(Query, cn)
            command.Parameters.AddWithValue("@BillNo", Bill)
            read = command.ExecuteReader
            ' Receipts come in date order, one row each, with the received amount in column 1
            ' where updateBalance reads it. loadpay becomes True on the first row.
            While read.Read
                DgPAY.Rows.Add(Format(read("Date"), "dd-MM-yyyy"), FormatNumber(read("Recieved"), 2))
                loadpay = True
            End While
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, _
           "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
        ' Recomputes the totals whether or not any receipts were found, so the advance and balance
        ' match the reloaded grid.
        updateTotal()
        Return loadpay
    End Function
End Class
