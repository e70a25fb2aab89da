Imports System.Data.OleDb
Imports System.Data
Imports MySql.Data.MySqlClient


Public Class frmQuery


    Dim Query As String
    ''' <summary>
    ''' One connection built from the parent form's server address and port, shared by LoadTables
    ''' and RunQuery; each opens it, runs one command, then closes and disposes it in its Finally
    ''' block.
    ''' </summary>
    Dim cn As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD;database=Obratec")
    Dim read As MySqlDataReader
    Dim da As MySqlDataAdapter
    ''' <summary>
    ''' Reused for every result; RunQuery clears both its rows and its columns, so a query with a
    ''' different column set does not merge with the previous result.
    ''' </summary>
    Dim DT As New DataTable
    Dim DataChanged As Boolean = False
    Dim gridRow As Integer = 0
    Dim gridColumn As Integer = 0
    
    Dim AutoSection As New AutoCompleteStringCollection

    Private Sub frmQuery_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.MdiParent = mdiform
        Me.Left = 0
        Me.Top = 0
        Me.Width = mdiform.Panel1.Left - 15
        Me.Height = mdiform.StatusStrip1.Top - 40
        lblDB.Text = mdiform.ClientID
        LoadTables()
    End Sub

    Private Sub RunQuery(ByVal limit As Integer)
        DT.Clear()
        da = Nothing
        DT.Columns.Clear()
        DGW1.DataSource = Nothing

        ' Trailing semicolons and spaces are stripped so that a limit clause can be appended, e.g.
        ' "select * from t; " with limit 50 becomes "select * from t limit 50".
        Dim baseQuery As String = txtQuery.Text.Trim().TrimEnd(";"c).TrimEnd()
        ' A limit of 0, which an empty limit box produces, or a query that already contains the
        ' word limit, leaves the query untouched.
        If limit > 0 AndAlso Not Regex.IsMatch(baseQuery, "\blimit\b", RegexOptions.IgnoreCase) Then
            Query = baseQuery & " limit " & limit
        Else
            ' The untrimmed original text is sent here, not baseQuery.
            Query = txtQuery.Text
        End If
        Dim Cmd As MySqlCommand
        Dim Cb As MySqlCommandBuilder

        Try

            cn.Open()

            Cmd = New MySqlCommand
            Cmd.CommandType = CommandType.Text
            Cmd.CommandText = Query
            Cmd.Connection = cn
            da = New MySqlDataAdapter(Cmd)
            da.Fill(DT)
            Cb = New MySqlCommandBuilder(da)

            DGW1.AutoGenerateColumns = True
            DGW1.DataSource = DT
            DGW1.Refresh()
            DGW1.ReadOnly = True

            Cmd.Dispose()
            Cmd = Nothing

            cn.Close()

        Catch myerror As MySqlException
            ' Any MySqlException is shown with this message, including SQL syntax errors and not
            ' only failed connections.
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try

    End Sub

    Private Sub txtLimit_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles txtLimit.KeyPress
        ' Only digits and control keys such as Backspace are accepted, so typed input parses to a
        ' non-negative integer.
        If Not Char.IsDigit(e.KeyChar) And Not Char.IsControl(e.KeyChar) Then
            e.Handled = True
        End If
    End Sub

    Private Sub btnRUN_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRUN.Click
        ' Whole-word match only: the lookarounds reject a keyword that has an identifier character
        ' on either side, so "updated_at" passes while "update" is blocked. replace followed by
        ' "(" is allowed as the string function, but other uses of replace are refused.
        If Regex.IsMatch(txtQuery.Text, "(?<![A-Za-z_$])(delete|insert|update|drop|alter|add|truncate|create|rename|replace(?!\s*\()|grant|revoke|load|call|set|lock|prepare|into)(?![A-Za-z0-9_$])", RegexOptions.IgnoreCase) Then
            MsgBox("You Cannot use keywords like Delete, Insert, Update, Drop, Alter or Add", vbInformation)
        Else
            ' Val returns 0 for empty text, which RunQuery treats as no limit.
            RunQuery(CInt(Val(txtLimit.Text)))
        End If

    End Sub

    Private Sub LoadTables()
        ' Backticks in the database name are doubled so the name stays one quoted identifier.
        Query = "show tables from `" & mdiform.ClientID.Replace("`", "``") & "`;"


        Try


            cn.Open()
            Dim cmd As New MySqlCommand(Query, cn)
            read = cmd.ExecuteReader
            If read.HasRows = True Then
                While read.Read
                    ' SHOW TABLES returns its single column as Tables_in_<database>, so the column
                    ' name is built from the client ID; the table named client is left out of the
                    ' list.
                    If read("tables_in_" & mdiform.ClientID) <> "client" Then

                        DataGridView1.Rows.Add(read("tables_in_" & mdiform.ClientID))
                    End If


                End While
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
    End Sub

    Private Sub DataGridView1_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DataGridView1.CellContentClick
        ' Fills the query box only; the user still presses Run, which applies the keyword check
        ' and the limit.
        txtQuery.Text = "select * from `" & mdiform.ClientID & "`.`" & DataGridView1.CurrentCell.Value & "`"
    End Sub


    Private Sub btnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExport.Click
        Using ExcelPack As New OfficeOpenXml.ExcelPackage
        With ExcelPack.Workbook.Properties
            .Author = "Example Vendor"
            .Title = "EXPORTED Numbers"
            .Subject = "EXAMPLE VENDOR"
            .Created = Date.Now
        End With
        Dim WSheet1 As OfficeOpenXml.ExcelWorksheet
        WSheet1 = ExcelPack.Workbook.Worksheets.Add("Numbers")
        Dim SFD As New SaveFileDialog
        SFD.Filter = "Excel  File (*.xls)|*.xls*|All files (*.*)|*.*"
        SFD.Title = "SELECT EXCEL FILE NAME AND PATH"
        SFD.DefaultExt = "xlsx"
        SFD.FileName = "Query"
        If SFD.ShowDialog = Windows.Forms.DialogResult.OK Then
            If SFD.FileName <> "" Then

                For row As Integer = 0 To DGW1.RowCount - 1
                    For col As Integer = 0 To DGW1.ColumnCount - 1

                        With WSheet1
                            ' Worksheet cells are 1-based while grid indexes are 0-based; no
                            ' header row is written, so row 1 holds the first data row.
                            .Cells(row + 1, col + 1).Value = DGW1(col, row).Value.ToString

                        End With

                    Next
                Next
                WSheet1.Cells.AutoFitColumns()
                ' Any name containing "xlsx" is saved as typed; otherwise ".xlsx" is appended, so
                ' "Query.xls" becomes "Query.xls.xlsx".
                If SFD.FileName.Contains("xlsx") Then
                    Dim objFI As New IO.FileInfo(SFD.FileName)
                    ExcelPack.SaveAs(objFI)
                    MsgBox("Data Exported Successfully", vbInformation)
                Else
                    Dim objFI As New IO.FileInfo(SFD.FileName & ".xlsx")
                    ExcelPack.SaveAs(objFI)
                    MsgBox("Data Exported Successfully", vbInformation)
                End If
            Else
                MsgBox("No File Name Selected")
                Exit Sub
            End If



        End If
        End Using
    End Sub
End Class
