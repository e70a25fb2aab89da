Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.Drawing.Printing
Imports System.Web.HttpUtility
Imports System.Web.HttpServerUtility
Partial Public Class tech
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Finds where the nested group (an entry starting with "G") begins in the test group TestId
    ''' and sets BiogramStart and CultureEnd. If several entries start with "G", only the last one's
    ''' values remain.
    ''' </summary>
    Private Sub FindEnd(ByVal TestId As String)
        Dim con2 As New MySqlConnection("server=" & mdiform.IPAddress & ";Port=" & mdiform.MySQLPort & ";user id=laboratory;password=<password>;database=Labsoft")
        Dim cmd2 As MySqlCommand
        Dim read2 As MySqlDataReader
        Dim Query2, Tests2 As String
        Dim Tests(), TestBio() As String
        Try
            con2.Open()
            ' Only the ID is bound as a parameter. The schema name comes from mdiform.ClientID and
            ' is joined into the text, because identifiers cannot be parameters.
            Query2 = "SELECT `Tests` FROM `" & mdiform.ClientID & "`.`testgroup` WHERE ID = @id;"
            cmd2 = New MySqlCommand(Query2, con2)
            ' Drops the first character of TestId, so the lookup uses only the rest of it. The
            ' same is done for each "G" entry below.
            cmd2.Parameters.AddWithValue("@id", Mid(TestId, 2, Len(TestId) - 1))
            read2 = cmd2.ExecuteReader
            If (read2.HasRows) = True Then
                read2.Read()
                Tests2 = read2.Item("Tests")
                Tests = Tests2.Split(",")
            End If
            read2.Close()

            For i = 0 To Tests.Count - 1
                If Mid(Tests(i), 1, 1) = "G" Then
                    ' One-based position just after the "G" entry.
                    BiogramStart = i + 1
                    Query2 = "SELECT `Tests` FROM `" & mdiform.ClientID & "`.`testgroup` WHERE ID = @id;"
                    cmd2 = New MySqlCommand(Query2, con2)
                    cmd2.Parameters.AddWithValue("@id", Mid(Tests(i), 2, Len(Tests(i)) - 1))
                    read2 = cmd2.ExecuteReader
                    If (read2.HasRows) = True Then
                        read2.Read()
                        Tests2 = read2.Item("Tests")
                        TestBio = Tests2.Split(",")
                        ' For example, 5 entries in the group and 4 in the nested group give
                        ' CultureEnd = 4 + 3 = 7.
                        CultureEnd = (Tests.Count - 1) + (TestBio.Count - 1)
                    End If
                    read2.Close()
                End If
            Next
            con2.Close()

        Catch myerror As MySqlException
            ' Only MySqlException is caught here. Other errors pass to the caller, and the Finally
            ' block still disposes the connection.
            MessageBox.Show("Cannot connect to database: " & myerror.Message, "Error Connection", MessageBoxButtons.RetryCancel, MessageBoxIcon.Warning)
        Finally
            con2.Dispose()
        End Try
    End Sub
    
    ''' <summary>
    ''' Draws the patient block and the dates, then the column heading row. Rows sit at TMargin +0
    ''' name, +20 age/sex, +40 referred by, +60 ID and +80 location.
    ''' </summary>
    Private Sub PrintHeading(ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        e.Graphics.DrawString(mdiform.PidNo, pFont, Brushes.Black, LMargin, TMargin + 60)
        e.Graphics.DrawString(mdiform.PName, pFont, Brushes.Black, LMargin, TMargin)
        e.Graphics.DrawString(mdiform.AgeSex, pFont, Brushes.Black, LMargin, TMargin + 20)
        e.Graphics.DrawString(mdiform.RefBy, pFont, Brushes.Black, LMargin, TMargin + 40)
        If mdiform.LocationInReport = "Yes" Then
            ' The location value is the text after the first ")" in lblName.Text, with spaces
            ' removed, so the label needs at least one ")".
            Dim Name As String = lblName.Text.Replace(" ", "")
            Dim arrayName() As String = Name.Split(")")
            e.Graphics.DrawString(mdiform.PLocation, pFont, Brushes.Black, LMargin, TMargin + 80)
            ' If any label is longer than 8 characters, the value column moves 30 to the right so
            ' values don't overlap the labels.
            If Len(mdiform.RefBy) > 8 Or Len(mdiform.AgeSex) > 8 Or Len(mdiform.PName) > 8 Or Len(mdiform.PidNo) > 8 Or Len(mdiform.PLocation) > 8 Then
                Dim AdjustLoc As Integer = 30
                e.Graphics.DrawString(":  " & CustomerId, bFont, Brushes.Black, LMargin + 80 + AdjustLoc, TMargin + 60)
                e.Graphics.DrawString(":  " & CustomerName, bFont, Brushes.Black, LMargin + 80 + AdjustLoc, TMargin)
                e.Graphics.DrawString(":  " & cAge & " / " & cSex, pFont, Brushes.Black, LMargin + 80 + AdjustLoc, TMargin + 20)
                e.Graphics.DrawString(":  " & DoctorName, pFont, Brushes.Black, LMargin + 80 + AdjustLoc, TMargin + 40)
                e.Graphics.DrawString(":  " & arrayName(1), pFont, Brushes.Black, LMargin + 80 + AdjustLoc, TMargin + 80)
            Else
                e.Graphics.DrawString(":  " & CustomerId, bFont, Brushes.Black, LMargin + 80, TMargin + 60)
                e.Graphics.DrawString(":  " & CustomerName, bFont, Brushes.Black, LMargin + 80, TMargin)
                e.Graphics.DrawString(":  " & cAge & " / " & cSex, pFont, Brushes.Black, LMargin + 80, TMargin + 20)
                e.Graphics.DrawString(":  " & DoctorName, pFont, Brushes.Black, LMargin + 80, TMargin + 40)
                e.Graphics.DrawString(":  " & arrayName(1), pFont, Brushes.Black, LMargin + 80, TMargin + 80)
            End If
        Else
            If Len(mdiform.RefBy) > 8 Or Len(mdiform.AgeSex) > 8 Or Len(mdiform.PName) > 8 Or Len(mdiform.PidNo) > 8 Then
                Dim AdjustLoc As Integer = 30
                e.Graphics.DrawString(":  " & CustomerId, bFont, Brushes.Black, LMargin + 80 + AdjustLoc, TMargin + 60)
                e.Graphics.DrawString(":  " & CustomerName, bFont, Brushes.Black, LMargin + 80 + AdjustLoc, TMargin)
                e.Graphics.DrawString(":  " & cAge & " / " & cSex, pFont, Brushes.Black, LMargin + 80 + AdjustLoc, TMargin + 20)
                e.Graphics.DrawString(":  " & DoctorName, pFont, Brushes.Black, LMargin + 80 + AdjustLoc, TMargin + 40)
            Else
                e.Graphics.DrawString(":  " & CustomerId, bFont, Brushes.Black, LMargin + 80, TMargin + 60)
                e.Graphics.DrawString(":  " & CustomerName, bFont, Brushes.Black, LMargin + 80, TMargin)
                e.Graphics.DrawString(":  " & cAge & " / " & cSex, pFont, Brushes.Black, LMargin + 80, TMargin + 20)
                e.Graphics.DrawString(":  " & DoctorName, pFont, Brushes.Black, LMargin + 80, TMargin + 40)
            End If
        End If
        If mdiform.BarcodeInReport = "Yes" Then
            Dim PrintImage As System.Drawing.Image
            ' Bitmap.FromFile keeps the file locked until the image is disposed, so it is released
            ' right after drawing.
            PrintImage = Bitmap.FromFile(Application.UserAppDataPath & "\" & "SampleID.jpg")
            ' The barcode fills TMargin +40 to +100, so the dates in this branch use the first two
            ' rows.
            e.Graphics.DrawImage(PrintImage, LMargin + 540, TMargin + 40, 170, 60)
            PrintImage.Dispose()

            e.Graphics.DrawLine(Pens.Black, LMargin - 10, TMargin + 100, 800, TMargin + 100)
            e.Graphics.DrawLine(Pens.Black, LMargin - 10, TMargin + 130, 800, TMargin + 130)

            Dim BarcodeSize, DateSize, ReportSize As SizeF
            Dim FontNo As Single

            DateSize = e.Graphics.MeasureString(mdiform.SampleDate, pFont)
            ReportSize = e.Graphics.MeasureString(mdiform.ReportDate, pFont)
            BarcodeSize = e.Graphics.MeasureString(mdiform.PBarcode, pFont)

            ' Date labels are right-aligned to end at LMargin+530 (or +600) by subtracting the
            ' widest label. For example, a widest label of 90 starts every label at LMargin+440.
            FontNo = Math.Max(DateSize.Width, ReportSize.Width)

            ' These checks are case-sensitive. Only exactly "no" shows the time, and anything else
            ' counts as hidden.
            If mdiform.HideReportTime = "no" Then
                ' When the approve time is hidden, the report date row is dropped and the sample
                ' date takes the second row.
                If mdiform.HideApproveTime = "no" Then
                    e.Graphics.DrawString(mdiform.SampleDate, pFont, Brushes.Black, LMargin + 530 - FontNo, TMargin)
                    e.Graphics.DrawString(":  " & RegDate, pFont, Brushes.Black, LMargin + 540, TMargin)
                    e.Graphics.DrawString(mdiform.ReportDate, pFont, Brushes.Black, LMargin + 530 - FontNo, TMargin + 20)
                    e.Graphics.DrawString(":  " & ReportDate, pFont, Brushes.Black, LMargin + 540, TMargin + 20)
                Else
                    e.Graphics.DrawString(mdiform.SampleDate, pFont, Brushes.Black, LMargin + 530 - FontNo, TMargin + 20)
                    e.Graphics.DrawString(":  " & RegDate, pFont, Brushes.Black, LMargin + 540, TMargin + 20)
                End If
            Else
                If mdiform.HideApproveTime = "no" Then
                    e.Graphics.DrawString(mdiform.SampleDate, pFont, Brushes.Black, LMargin + 600 - FontNo, TMargin)
                    ' With time hidden, only the first 11 characters of the date are printed, and
                    ' the columns move right by 70.
                    e.Graphics.DrawString(":  " & Mid(RegDate, 1, 11), pFont, Brushes.Black, LMargin + 610, TMargin)
                    e.Graphics.DrawString(mdiform.ReportDate, pFont, Brushes.Black, LMargin + 600 - FontNo, TMargin + 20)
                    e.Graphics.DrawString(":  " & Mid(ReportDate, 1, 11), pFont, Brushes.Black, LMargin + 610, TMargin + 20)
                Else
                    e.Graphics.DrawString(mdiform.SampleDate, pFont, Brushes.Black, LMargin + 600 - FontNo, TMargin + 20)
                    e.Graphics.DrawString(":  " & Mid(RegDate, 1, 11), pFont, Brushes.Black, LMargin + 610, TMargin + 20)
                End If
            End If
        Else
            Dim BarcodeSize, DateSize, ReportSize As SizeF
            Dim FontNo As Single

            DateSize = e.Graphics.MeasureString(mdiform.SampleDate, pFont)
            ReportSize = e.Graphics.MeasureString(mdiform.ReportDate, pFont)
            BarcodeSize = e.Graphics.MeasureString(mdiform.PBarcode, pFont)

            FontNo = Math.Max(DateSize.Width, ReportSize.Width)
            ' Here the sample ID label also shares the right edge, so its width counts as well.
            FontNo = Math.Max(FontNo, BarcodeSize.Width)
            ' Only exactly "No" reaches this block. Any other value draws no sample row, no dates
            ' and no rules.
            If mdiform.BarcodeInReport = "No" Then
                e.Graphics.DrawString(mdiform.PBarcode, pFont, Brushes.Black, LMargin + 530 - FontNo, TMargin)
                e.Graphics.DrawString(":  " & Me.TxtSid.Text, bFont, Brushes.Black, LMargin + 540, TMargin)

                e.Graphics.DrawLine(Pens.Black, LMargin - 10, TMargin + 100, 800, TMargin + 100)
                e.Graphics.DrawLine(Pens.Black, LMargin - 10, TMargin + 130, 800, TMargin + 130)

                If mdiform.HideReportTime = "no" Then
                    If mdiform.HideApproveTime = "no" Then
                        e.Graphics.DrawString(mdiform.SampleDate, pFont, Brushes.Black, LMargin + 530 - FontNo, TMargin + 20)
                        e.Graphics.DrawString(":  " & RegDate, pFont, Brushes.Black, LMargin + 540, TMargin + 20)
                        e.Graphics.DrawString(mdiform.ReportDate, pFont, Brushes.Black, LMargin + 530 - FontNo, TMargin + 40)
                        e.Graphics.DrawString(":  " & ReportDate, pFont, Brushes.Black, LMargin + 540, TMargin + 40)
                    Else
                        e.Graphics.DrawString(mdiform.SampleDate, pFont, Brushes.Black, LMargin + 530 - FontNo, TMargin + 40)
                        e.Graphics.DrawString(":  " & RegDate, pFont, Brushes.Black, LMargin + 540, TMargin + 40)
                    End If
                Else
                    If mdiform.HideApproveTime = "no" Then
                        e.Graphics.DrawString(mdiform.SampleDate, pFont, Brushes.Black, LMargin + 600 - FontNo, TMargin + 20)
                        e.Graphics.DrawString(":  " & Mid(RegDate, 1, 11), pFont, Brushes.Black, LMargin + 610, TMargin + 20)
                        e.Graphics.DrawString(mdiform.ReportDate, pFont, Brushes.Black, LMargin + 600 - FontNo, TMargin + 40)
                        e.Graphics.DrawString(":  " & Mid(ReportDate, 1, 11), pFont, Brushes.Black, LMargin + 610, TMargin + 40)
                    Else
                        e.Graphics.DrawString(mdiform.SampleDate, pFont, Brushes.Black, LMargin + 600 - FontNo, TMargin + 40)
                        e.Graphics.DrawString(":  " & Mid(RegDate, 1, 11), pFont, Brushes.Black, LMargin + 610, TMargin + 40)
                    End If
                End If
            End If
        End If

        If mdiform.ResultStyle = "Normal With Boxes" Then
            ' The box matches the two rules at TMargin+100 and +130. Column separators sit 10 to
            ' the left of each heading position.
            e.Graphics.DrawRectangle(Pens.Black, LMargin - 10, TMargin + 100, 770, 30)
            ' The positions are stored as text, and CInt/CDbl throw if they are not numeric.
            e.Graphics.DrawLine(Pens.Black, LMargin + CInt(mdiform.ValuePosition) - 10, TMargin + 100, LMargin + CInt(mdiform.ValuePosition) - 10, TMargin + 130)
            e.Graphics.DrawLine(Pens.Black, LMargin + CInt(mdiform.NormalPosition) - 10, TMargin + 100, LMargin + CInt(mdiform.NormalPosition) - 10, TMargin + 130)
        End If
        e.Graphics.DrawString(mdiform.TestHeading, bFont, Brushes.Black, LMargin + CDbl(mdiform.TestPosition), TMargin + 105)
        e.Graphics.DrawString(mdiform.ValueHeading, bFont, Brushes.Black, LMargin + CDbl(mdiform.ValuePosition), TMargin + 105)
        ' The unit column and its separator are drawn only when the heading is not blank.
        If Not Trim(mdiform.UnitHeading) = "" Then
            If mdiform.ResultStyle = "Normal With Boxes" Then
                e.Graphics.DrawLine(Pens.Black, LMargin + CInt(mdiform.UnitPosition) - 10, TMargin + 100, LMargin + CInt(mdiform.UnitPosition) - 10, TMargin + 130)
            End If
            e.Graphics.DrawString(mdiform.UnitHeading, bFont, Brushes.Black, LMargin + CDbl(mdiform.UnitPosition), TMargin + 105)
        End If
        e.Graphics.DrawString(mdiform.NormalHeading, bFont, Brushes.Black, LMargin + CDbl(mdiform.NormalPosition), TMargin + 105)
    End Sub
    ''' <summary>
    ''' Draws the stored header image if there is one. Otherwise it draws the lab name, address and
    ''' telephone centred.
    ''' </summary>
    Private Sub PrintHeader(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        If Not IsNothing(Header) Then
            ' The image is stretched to 820 wide and to TMargin-20 high. Image.FromStream needs
            ' the stream left open while the image is in use.
            e.Graphics.DrawImage(Image.FromStream(Header), 0, 0, 820, TMargin - 20)
        Else
            ' Text is centred on x = 420. For example, a name 300 wide starts at 270.
            Dim Xern As Single = 420 - (e.Graphics.MeasureString(mdiform.LabName.Replace("|", " "), NFont).Width / 2)
            e.Graphics.DrawString(mdiform.LabName.Replace("|", " "), NFont, Brushes.Black, Xern, 40)
            Xern = 420 - (e.Graphics.MeasureString(mdiform.LabAddress, AFont).Width / 2)
            e.Graphics.DrawString(mdiform.LabAddress, AFont, Brushes.Black, Xern, 80)
            Xern = 420 - (e.Graphics.MeasureString(mdiform.LabTel, AFont).Width / 2)
            e.Graphics.DrawString(mdiform.LabTel, AFont, Brushes.Black, Xern, 115)
            e.Graphics.DrawLine(Pens.Black, 0, 140, 1000, 140)
        End If
    End Sub
    Private Sub PrintFooter(ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        If Not IsNothing(Footer) Then
            ' The footer image ends at y = 1140 and is BMargin high.
            e.Graphics.DrawImage(Image.FromStream(Footer), 0, 1140 - BMargin, 820, BMargin)
        Else
            ' Only the text before the first "|" of LabTime is printed. It sits below a rule 10
            ' higher.
            Dim Xern As Single = 420 - (e.Graphics.MeasureString(mdiform.LabTime.Split("|")(0), bFont).Width / 2)
            e.Graphics.DrawString(mdiform.LabTime.Split("|")(0), bFont, Brushes.Black, Xern, 1130 - BMargin)
            e.Graphics.DrawLine(Pens.Black, 0, 1120 - BMargin, 1000, 1120 - BMargin)
        End If
    End Sub
End Class
