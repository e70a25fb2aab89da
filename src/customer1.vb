Imports MySql.Data.MySqlClient
Imports Spire.Barcode
Imports System.Drawing.Printing

Partial Public Class customer1
    Inherits System.Windows.Forms.Form

    Private WithEvents Bcc1 As Spire.Barcode.Forms.BarCodeControl

    Private Sub Form1_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Me.MdiParent = mdiform
        Me.Left = 0
        Me.Top = 0
        pnlEdit.Left = 0
        pnlEdit.Top = 188
        Me.DataGridView1.DefaultCellStyle.Font = New Font(Me.DataGridView1.DefaultCellStyle.Font.Size, Me.Font.Size.ToString("9"))
        Me.DataGridView1.ColumnHeadersDefaultCellStyle.Font = New Font(Me.DataGridView1.ColumnHeadersDefaultCellStyle.Font.Size, Me.Font.Size.ToString("9"))
        Me.DGW1.DefaultCellStyle.Font = New Font(Me.DGW1.DefaultCellStyle.Font.Size, Me.Font.Size.ToString("9"))
        Me.DGW1.ColumnHeadersDefaultCellStyle.Font = New Font(Me.DGW1.ColumnHeadersDefaultCellStyle.Font.Size, Me.Font.Size.ToString("9"))
        Me.DgwTests.DefaultCellStyle.Font = New Font(Me.DgwTests.DefaultCellStyle.Font.Size, Me.Font.Size.ToString("9"))
        Me.DgwTests.ColumnHeadersDefaultCellStyle.Font = New Font(Me.DgwTests.ColumnHeadersDefaultCellStyle.Font.Size, Me.Font.Size.ToString("9"))
        ' Features "1" and "2" force showIpOp to "no", so this block must stay before the showIpOp
        ' check further down. Feature 3 leaves showIpOp unchanged, so that later check can still
        ' hide txtIP and lblIP again.
        If mdiform.Features = "1" Then
            GrpHistory.Visible = False
            mdiform.showIpOp = "no"
        ElseIf mdiform.Features = "2" Then
            GrpHistory.Visible = True
            txtIP.Visible = False
            lblIP.Visible = False
            mdiform.showIpOp = "no"
        ElseIf mdiform.Features = "3" Then
            GrpHistory.Visible = True
            txtIP.Visible = True
            lblIP.Visible = True
        End If

        If mdiform.PrinterType.ToLower = "laser" Then
            PrnLaser.Checked = True
        Else
            PrnLaser.Checked = False
        End If
        cbodr.AutoCompleteCustomSource = mdiform.AutoDr
        cusAdd.AutoCompleteCustomSource = mdiform.AutoLoc
        DgwTests.Visible = False
        ' This comparison is case-sensitive, unlike PrinterType and CusStart, which are lowercased
        ' first.
        If mdiform.AutoPrint = "yes" Then
            ChkPrint.Checked = True
        Else : ChkPrint.Checked = False
        End If
        ' This is inverted: DuplicateBill "yes" leaves chkBill unchecked.
        If mdiform.DuplicateBill = "yes" Then
            chkBill.Checked = False
        Else : chkBill.Checked = True
        End If

        If mdiform.PrintTestRequest = "yes" Then
            chkTestRequest.Checked = True
        Else : chkTestRequest.Checked = False
        End If

        If mdiform.showIpOp = "yes" Then
            lblIP.Visible = True
            txtIP.Text = ""
            txtIP.Visible = True
        Else
            lblIP.Visible = False
            txtIP.Text = " "
            txtIP.Visible = False
        End If

        ' When restricted, only Status 1 may edit the discount. Any other BillDiscount value
        ' leaves ReadOnly as set in the designer.
        If mdiform.BillDiscount = "restrict" Then
            If Not mdiform.Status = 1 Then
                TxtDiscount.ReadOnly = True
            Else
                TxtDiscount.ReadOnly = False
            End If
        End If

        If mdiform.CusStart.ToLower = "title" Then
            CusTitle.Focus()
        Else
            CusName.Focus()
        End If

        ' Column 4 is picked by position, so reordering DGW1's columns changes what gets hidden.
        ' The column is never shown again here.
        If mdiform.DoubleRates = "no" Then
            DGW1.Columns(4).Visible = False
        End If

        ' With no name entered, both the patient ID and the bill number are fetched. With a name
        ' already present, only the bill number is fetched.
        If CusName.Text = "" Then
            LoadNextCIDNumber()
        Else
            LoadNextBillNumber()
        End If

    End Sub


    Private Sub LoadNextCIDNumber()
        ' With no patients yet, the first ID is 500001. Otherwise it is the highest CID plus one,
        ' e.g. 500123 becomes 500124. The number is only read and shown here; nothing is written
        ' or reserved.
        Query = "SELECT ifnull(max(`CID`)+1,500001) as `NextCID` FROM `" & mdiform.ClientID & "`.`Customer`"
        Try
            cn.Open()
            Dim cm As New MySqlCommand(Query, cn)
            read = cm.ExecuteReader
            ' MAX without GROUP BY always returns exactly one row, so this branch is always taken.
            ' IFNULL keeps the value from being NULL.
            If read.HasRows = True Then
                Do While read.Read
                    CusID.Text = read("NextCID")
                Loop
            Else : CusID.Text = ""
            End If
            ' The reader must be closed before the next command runs on the same connection,
            ' because Connector/NET allows only one open reader per connection.
            read.Close()

            ' Bill numbers follow the same rule: 100001 for an empty Bill table, otherwise the
            ' highest BillNo plus one.
            Query = "SELECT ifnull(max(`BillNo`)+1,100001) as `NextBill` FROM `" & mdiform.ClientID & "`.`Bill`"
            cm = New MySqlCommand(Query, cn)
            read = cm.ExecuteReader
            If read.HasRows = True Then
                Do While read.Read
                    lblBillNo.Text = read("NextBill")
                Loop
            Else : lblBillNo.Text = ""
            End If
            read.Close()
            cn.Close()
        Catch ex As MySqlException
            MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Sub

    Private Sub LoadNextBillNumber()
        Query = "SELECT ifnull(max(`BillNo`)+1,100001) as `NextBill` FROM `" & mdiform.ClientID & "`.`Bill`"
        Try
            cn.Open()
            Dim cm As New MySqlCommand(Query, cn)
            read = cm.ExecuteReader
            If read.HasRows = True Then
                Do While read.Read
                    lblBillNo.Text = read("NextBill")
                Loop
            Else : lblBillNo.Text = ""
            End If
            read.Close()
            cn.Close()
        Catch ex As MySqlException
            MessageBox.Show("Cannot connect to database: " & ex.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Exclamation)
        Finally
            cn.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' This is a full reset. It also clears the name, OldUser and TestsToRequest, which
    ''' ClearCustData keeps.
    ''' </summary>
    Private Sub clear()
        OldUser = False
        TestsToRequest = ""
        CusTitle.Enabled = True
        CusAge.Enabled = True
        CusMonth.Enabled = True
        male.Enabled = True
        female.Enabled = True
        CusMob.Enabled = True
        CusEmail.Enabled = True
        cusAdd.Enabled = True
        cbodr.Enabled = True
        txtIP.Enabled = True

        txtIP.Text = ""
        CusID.Text = ""
        ' The index is set before the text is cleared, so the box ends up blank rather than
        ' showing item 0.
        CusTitle.SelectedIndex = 0
        CusTitle.Text = ""
        CusName.Text = ""
        CusAge.Text = ""
        CusMonth.Text = ""
        male.Checked = True
        CusMob.Text = ""
        CusEmail.Text = ""
        cusAdd.Text = ""
        cbodr.Text = ""
        GrdHistory.Rows.Clear()
        BtnSave.Enabled = True
        BtnSave.Text = "&Save Customer"
        DataGridView1.Visible = False
        Passwd.Text = ""
        resetcolor()
        If mdiform.CusStart.ToLower = "title" Then
            CusTitle.Focus()
        Else
            CusName.Focus()
        End If

        cn.Close()

    End Sub
    ''' <summary>
    ''' This is the same as clear but keeps CusName, OldUser and TestsToRequest.
    ''' </summary>
    Private Sub ClearCustData()
        CusTitle.Enabled = True
        CusAge.Enabled = True
        CusMonth.Enabled = True
        male.Enabled = True
        female.Enabled = True
        CusMob.Enabled = True
        CusEmail.Enabled = True
        cusAdd.Enabled = True
        cbodr.Enabled = True
        txtIP.Enabled = True

        txtIP.Text = ""
        CusID.Text = ""
        CusTitle.SelectedIndex = 0
        CusTitle.Text = ""
        CusAge.Text = ""
        CusMonth.Text = ""
        male.Checked = True
        CusMob.Text = ""
        CusEmail.Text = ""
        cusAdd.Text = ""
        cbodr.Text = ""
        GrdHistory.Rows.Clear()
        BtnSave.Enabled = True
        BtnSave.Text = "&Save Customer"
        DataGridView1.Visible = False
        Passwd.Text = ""
        resetcolor()
        If mdiform.CusStart.ToLower = "title" Then
            CusTitle.Focus()
        Else
            CusName.Focus()
        End If

        cn.Close()

    End Sub
    ''' <summary>
    ''' This is a lighter reset than ClearCustData. It keeps the name and the title selection,
    ''' leaves DataGridView1 visible, skips resetcolor and focus, and does not close cn.
    ''' </summary>
    Private Sub ClearCustDetails()
        CusTitle.Enabled = True
        CusAge.Enabled = True
        CusMonth.Enabled = True
        male.Enabled = True
        female.Enabled = True
        CusMob.Enabled = True
        CusEmail.Enabled = True
        cusAdd.Enabled = True
        cbodr.Enabled = True
        txtIP.Enabled = True

        txtIP.Text = ""
        CusID.Text = ""
        CusTitle.Text = ""
        CusAge.Text = ""
        CusMonth.Text = ""
        male.Checked = True
        CusMob.Text = ""
        CusEmail.Text = ""
        cusAdd.Text = ""
        cbodr.Text = ""
        GrdHistory.Rows.Clear()
        BtnSave.Enabled = True
        BtnSave.Text = "&Save Customer"

        Passwd.Text = ""


    End Sub

End Class
