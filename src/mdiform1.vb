Imports MySql.Data.MySqlClient
Imports Microsoft.VisualBasic
Imports System.Windows.Forms.Form
Imports System.Net
Imports System.Net.Mail
Imports System.IO.Ports
Imports System.Windows
Partial Public Class mdiform
    Inherits System.Windows.Forms.Form
    Implements IMessageFilter

    ''' <summary>
    ''' Writes one row to the Logs table of the ClientID database for each call, on a fresh
    ''' connection that is disposed before returning.
    ''' </summary>
    Sub UpdateLog(ByVal Item As String, ByVal TechID As Integer, ByVal Trans As Integer)
        LogCn = New MySql.Data.MySqlClient.MySqlConnection("server=" + IPAddress + ";Port=" + MySQLPort + ";user id=laboratory;password=YOUR_PASSWORD")
        ' The timestamp comes from this PC's clock. Str pads non-negative numbers with a leading
        ' space, so a TechID of 7 is sent as ' 7' inside quotes.
        LogQuery = "INSERT INTO  `" + ClientID + "`.`Logs`(`Item`,`Date`,`TechId`,`Trans`)" & _
                "VALUES(@Item,'" & Format(Now, "yyyy/MM/dd HH:mm:ss") & "','" & Str(TechID) & "','" & Str(Trans) & "')"
        Try
            LogCn.Open()
            Dim LogCMD As New MySqlCommand(LogQuery, LogCn)
            ' Only Item is bound as a parameter, so its text is stored as given even when it
            ' contains quotes.
            LogCMD.Parameters.AddWithValue("@Item", Item)
            Dim LogC As Integer
            LogC = LogCMD.ExecuteNonQuery
            ' A single-row insert reports 1 affected row; 0 means nothing was logged, and the user
            ' is warned without an exception being raised.
            If LogC <= 0 Then
                MsgBox("LOG Updation Failed Please Inform the Software Support", MsgBoxStyle.Critical)
            End If
            LogCn.Close()
        Catch er As MySql.Data.MySqlClient.MySqlException
            ' Only MySqlException is caught here; any other exception reaches the caller. The
            ' pressed button is not read, so the sub returns either way.
            MessageBox.Show("Cannot connect to database: " & er.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            ' Runs even when Open or ExecuteNonQuery throws, so the connection is released on
            ' every path.
            LogCn.Dispose()
        End Try
    End Sub

End Class
