Imports MySql.Data.MySqlClient
Imports System.IO
Public Class FrmUsers
    ''' <summary>
    ''' Every database method shares this one connection; it opens it, runs its command, closes it,
    ''' and disposes it in Finally. The server address and port come from mdiform.
    ''' </summary>
    Dim cn As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=YOUR_DB_PASSWORD;database=Obratec")
    Dim Query As String
    Dim read As MySqlDataReader
    Dim da As MySqlDataAdapter
    ''' <summary>
    ''' DT and da outlive LoadLogin. The grid shows DT, and BtnSave_Click later pushes DT's edits
    ''' back through da. Both therefore belong to whatever load ran last.
    ''' </summary>
    Dim DT As New DataTable
    Dim img As Image
    Private Sub FrmUsers_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.MdiParent = mdiform
        Me.Left = 50
        Me.Top = 50

        LoadLogin()
        LoadSeal()
    End Sub
    Private Sub LoadLogin()
        ' The rows, the columns and both grid bindings are all reset, so each reload rebuilds the
        ' schema from scratch. Without this, a second load would add a second set of grid columns.
        DT.Clear()
        da = Nothing
        DT.Columns.Clear()
        DGW1.DataSource = Nothing
        DGW1.Columns.Clear()

        ' The client's schema name is joined into the text, not passed as a parameter, because
        ' MySQL parameters cannot stand for identifiers.
        Query = "SELECT * FROM `" + mdiform.ClientID + "`.`Login` ;"
        Try
            cn.Open()
            Dim cmd As New MySqlCommand
            cmd.CommandType = CommandType.Text
            cmd.CommandText = Query
            cmd.Connection = cn
            da = New MySqlDataAdapter(cmd)
            da.Fill(DT)
            ' The builder attaches to da and derives the UPDATE, INSERT and DELETE commands that
            ' da.Update uses in BtnSave_Click from this SELECT.
            Dim cmdb As New MySqlCommandBuilder(da)

            DGW1.AutoGenerateColumns = True
            DGW1.DataSource = DT
            ' Mono's grid makes no column for the byte() Signature; it goes in at index 6, where the
            ' lines below expect it.
            DGW1.Columns.Insert(6, New DataGridViewImageColumn With {.DataPropertyName = "Signature", .Visible = False})
            DGW1.Refresh()

            ' These indexes follow the column order that SELECT * returns, plus the Signature
            ' column inserted at 6. Adding or reordering a table column shifts every index below.
            ' Column 0 is taken as the row ID and column 1 as the user name elsewhere in this
            ' form.
            DGW1.Columns(0).ReadOnly = True
            DGW1.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
            DGW1.Columns(0).Width = 40
            DGW1.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable
            DGW1.Columns(1).Width = 80
            DGW1.Columns(2).Visible() = False
            DGW1.Columns(3).Width = 80
            DGW1.Columns(3).SortMode = DataGridViewColumnSortMode.NotSortable
            DGW1.Columns(4).Width = 200
            DGW1.Columns(4).SortMode = DataGridViewColumnSortMode.NotSortable
            DGW1.Columns(5).Width = 200
            DGW1.Columns(5).SortMode = DataGridViewColumnSortMode.NotSortable

            DGW1.Columns(6).Visible() = False
            DGW1.Columns(7).Width = 200
            DGW1.Columns(8).Width = 150
            DGW1.Columns(8).Visible() = False

            ' The connection is closed here only on success; on failure, Finally still disposes
            ' it.
            cmd.Dispose()
            cmd = Nothing
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
    End Sub


    Private Sub BtnPassword_Click(sender As System.Object, e As System.EventArgs) Handles BtnPassword.Click
        Dim usrpass As String
        ' InputBox returns an empty string both on Cancel and on an empty entry, so either one
        ' skips the update.
        usrpass = InputBox("Please Type New Password for : " & DGW1.CurrentRow.Cells(1).Value, "Create Password")

        If usrpass <> "" Then
            Query = "UPDATE `" + mdiform.ClientID + "`.`Login` SET `Password` = @Password WHERE `ID` = '" & Str(Convert.ToDouble(DGW1.CurrentRow.Cells(0).Value)) & "';"
            Try
                cn.Open()
                Dim cmd = New MySqlCommand(Query, cn)
                cmd.Parameters.AddWithValue("@Password", usrpass)
                ' The affected-row count comes back here; zero means no row took the new value,
                ' and the user is told so.
                Dim Save = cmd.ExecuteNonQuery
                If Save > 0 Then
                    MsgBox("Password changed for " & DGW1.CurrentRow.Cells(1).Value)
                Else
                    MsgBox("Password not Updated")
                End If
                cn.Close()
            Catch myerror As MySqlException
                MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
            Finally
                cn.Dispose()
            End Try
            ' Reloaded, as after a signature change, so a later Save compares against the new password.
            LoadLogin()
        End If

    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Dim usrid As String
        Dim usrmode As String
        Dim usrfullname As String
        Dim usrpass As String

        ' All four prompts always appear, even after an earlier one is cancelled. The password is
        ' the only value allowed to be empty.
        usrid = InputBox("Please Enter New User Name - without Spaces", "Add New UserID")
        usrmode = InputBox("Please Enter UserMode - A or T or C or U ", "Add UserMode")
        usrfullname = InputBox("Please Enter Full Name to be appeared on Reports", "Add Full Name")
        usrpass = InputBox("Please Type The Password for New User", "Create Password")

        If usrid <> "" And usrmode <> "" And usrfullname <> "" Then
            AddUser(usrid, usrmode, usrfullname, usrpass)
        End If
    End Sub
    Private Sub AddUser(ByVal User As String, ByVal Mode As String, ByVal FullName As String, ByVal uPassword As String)
        Dim sucess As Boolean
        ' Designation is written as an empty string, and any column not listed takes the table's
        ' default.
        Query = "INSERT INTO  `" + mdiform.ClientID + "`.`Login` (`User`,`Password`,`Mode`,`UserName`,`Designation`)VALUES(@User,@Password,@Mode,@FullName,'')"
        Try
            cn.Open()
            Dim cmd = New MySqlCommand(Query, cn)
            cmd.Parameters.AddWithValue("@User", User)
            cmd.Parameters.AddWithValue("@Password", uPassword)
            cmd.Parameters.AddWithValue("@Mode", Mode)
            cmd.Parameters.AddWithValue("@FullName", FullName)
            Dim Save = cmd.ExecuteNonQuery
            If Save > 0 Then
                MsgBox("Test Added Successfully")
                sucess = True
            Else
                MsgBox("Record is not Inserted")
            End If

            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
        ' The grid is reloaded only after a row was actually inserted, so DT and da then include
        ' it.
        If sucess = True Then LoadLogin()
    End Sub

    Private Sub BtnSave_Click(sender As System.Object, e As System.EventArgs) Handles BtnSave.Click
        Try
            If da Is Nothing Then Exit Sub
            ' Grid edits are committed before the nulls are filled in, so the loop below sees the
            ' user's latest values.
            DGW1.EndEdit()
            ' A row left in edit (the grid's current row) keeps its change from da.Update until this ends it.
            BindingContext(DT).EndCurrentEdit()
            Dim row As DataRow
            Dim col As DataColumn
            ' Each null becomes "" in a String column and 0 in any other column; for example, a
            ' null Designation is saved as "". Signature is skipped because a byte array cannot
            ' take either value. Setting a field marks its row Modified, so such rows are written
            ' back even if the user never touched them.
            For Each row In DT.Rows
                For Each col In DT.Columns
                    If col.ColumnName <> "Signature" Then
                        If (row.IsNull(col)) Then
                            If (col.DataType = System.Type.GetType("System.String")) Then
                                row.SetField(col, "")
                            Else
                                row.SetField(col, 0)
                            End If
                        End If
                    End If
                Next
            Next
            ' da.Update sends each added, changed or deleted row of DT through the commands the
            ' builder generated in LoadLogin.
            da.Update(DT)
            MsgBox("Data saved Successfully")

        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        End Try
    End Sub

    Private Sub LbLinfo_Click(sender As System.Object, e As System.EventArgs)

    End Sub

    Private Sub PctSign_Click(sender As System.Object, e As System.EventArgs) Handles PctSign.Click

    End Sub

    Private Sub BntUpload_Click(sender As System.Object, e As System.EventArgs) Handles BntUpload.Click

        ' The query and the open connection exist before the file is chosen. If the user cancels,
        ' Exit Sub still runs Finally, but the grid is not reloaded.
        Query = "UPDATE `" + mdiform.ClientID + "`.`Login` SET `Signature`= @Picture WHERE `ID` = '" & Str(Convert.ToDouble(DGW1.CurrentRow.Cells(0).Value)) & "';"
        Try
            cn.Open()
            Dim Cmd = New MySqlCommand(Query, cn)

            Dim OFD As New OpenFileDialog
            OFD.Filter = "JPG Images (*.jpg;*.jpeg)|*.jpg;*.jpeg"
            If OFD.ShowDialog = System.Windows.Forms.DialogResult.OK Then
                ' The chosen file is decoded and re-encoded as JPEG into memory. The Using blocks
                ' release the image, so the source file is not held open after its bytes are
                ' taken.
                Using Picture As Image = Image.FromFile(OFD.FileName)
                    Using ms As New MemoryStream
                        Picture.Save(ms, System.Drawing.Imaging.ImageFormat.Jpeg)
                        Cmd.Parameters.AddWithValue("@Picture", ms.ToArray)
                    End Using
                End Using

            Else
                Exit Sub
            End If

            Dim Save = Cmd.ExecuteNonQuery
            If Save > 0 Then
                MsgBox("Digital Signature Uploaded Successfully")
            Else
                MsgBox("Failed to upload Digital Signature")
            End If

            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
        ' The reload puts the new Signature bytes into DT, where DGW1_CellEnter reads them for the
        ' preview.
        LoadLogin()
    End Sub

    Private Sub BtnRemove_Click(sender As System.Object, e As System.EventArgs) Handles BtnRemove.Click
        ' The signature is cleared without confirmation; a success message appears only when a row
        ' matched the ID.
        Query = "UPDATE `" + mdiform.ClientID + "`.`Login` SET `Signature`=Null WHERE `ID` = '" & Str(Convert.ToDouble(DGW1.CurrentRow.Cells(0).Value)) & "';"
        Try
            cn.Open()
            Dim cmd = New MySqlCommand(Query, cn)
            Dim Save = cmd.ExecuteNonQuery
            If Save > 0 Then
                MsgBox("Digital Signature Removed")
            End If
            cn.Close()
        Catch myerror As MySqlException
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            cn.Dispose()
        End Try
        LoadLogin()
    End Sub

    Private Sub DGW1_CellEnter(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGW1.CellEnter
        ' The new-row placeholder has no stored row behind it, so it is excluded before the bound
        ' DataRowView is read.
        If Not DGW1.CurrentRow.IsNewRow AndAlso Not IsDBNull(CType(DGW1.CurrentRow.DataBoundItem, DataRowView)("Signature")) Then
            Dim imgbyarray() As Byte = CType(DGW1.CurrentRow.DataBoundItem, DataRowView)("Signature")
            Using ms As New MemoryStream(imgbyarray)
                ' GDI+ needs the source stream for as long as an image made from it lives. Copying
                ' into a new Bitmap lets the stream and tmp be disposed while PctSign keeps a copy
                ' that stands alone.
                Using tmp As Image = Image.FromStream(ms)
                    PctSign.Image = New Bitmap(tmp)
                End Using
            End Using
            PctSign.SizeMode = PictureBoxSizeMode.StretchImage

        Else : PctSign.Image = Nothing
        End If
    End Sub


    Private Sub btnAddSeal_Click(sender As System.Object, e As System.EventArgs) Handles btnAddSeal.Click
        Dim ofd As New OpenFileDialog
        ofd.Filter = "JPG Images (*.jpg;*.jpeg)|*.jpg;*.jpeg"
        ' The seal is a per-user file under Application.UserAppDataPath, not a database value.
        ofd.InitialDirectory = My.Computer.FileSystem.SpecialDirectories.Desktop

        If ofd.ShowDialog = DialogResult.OK Then
            PicSeal.BackgroundImage = Nothing
            ' Image.FromFile keeps its file locked until disposed, so the old seal is released
            ' before CopyFile overwrites Seal.jpg.
            If Not IsNothing(img) Then img.Dispose()

            ' The final True allows an existing Seal.jpg to be replaced.
            My.Computer.FileSystem.CopyFile(ofd.FileName, Application.UserAppDataPath & "\Seal.jpg", True)
            MsgBox("Seal Uploaded Successfully")
            LoadSeal()
        Else : Exit Sub
        End If
    End Sub
    Private Sub LoadSeal()
        ' img keeps the loaded seal so the add and delete handlers can release its file lock
        ' later. The delete button appears only when a seal file exists.
        If IO.File.Exists(Application.UserAppDataPath & "\Seal.jpg") Then
            ' GDI+ opens the file by itself, outside Mono's backslash mapping, so this path takes the
            ' platform's own separator.
            img = Image.FromFile(IO.Path.Combine(Application.UserAppDataPath, "Seal.jpg"))
            PicSeal.BackgroundImage = img
            btnDeleteSeal.Visible = True
        Else
            btnDeleteSeal.Visible = False
        End If
    End Sub

    Private Sub btnDeleteSeal_Click(sender As System.Object, e As System.EventArgs) Handles btnDeleteSeal.Click
        If MsgBox("Do You Really Want To Delete The Seal ?", MsgBoxStyle.Information + MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
            PicSeal.BackgroundImage = Nothing
            ' The delete button is visible only after LoadSeal has loaded a seal into img.
            ' Disposing img releases the file lock so DeleteFile can remove Seal.jpg.
            img.Dispose()
            My.Computer.FileSystem.DeleteFile(Application.UserAppDataPath & "\Seal.jpg")
            btnDeleteSeal.Visible = False
            MsgBox("Seal Deleted Succesfully!!", MsgBoxStyle.Information)
        End If
    End Sub
End Class
