' Fills a statement grid for the report type chosen in cboType, exports that grid to a landscape
' A4 PDF on the desktop, and starts printing. BtnView_Click sends each type to its own loader
' routine, and those routines fill DataGridView1. PDFStatment then reads the grid row by row. It
' uses each row's background colour to pick the shading and font, and it moves the shared yPos
' field down the page as a drawing cursor. chkDetailed reruns the view, so the grid always
' reflects the current options before export.
Imports MySql.Data.MySqlClient
Imports System.IO
Imports System.Math
Imports PdfSharp
Imports PdfSharp.Pdf
Imports PdfSharp.Drawing
Imports System.Drawing.Printing

Partial Public Class FrmStatements
    Inherits System.Windows.Forms.Form

    Friend WithEvents cboType As System.Windows.Forms.ComboBox
    Friend WithEvents BtnView As System.Windows.Forms.Button
    Friend WithEvents PrintDocument1 As System.Drawing.Printing.PrintDocument

#Region "Variable Declaration"

    ''' <summary>
    ''' Drawing cursor in PDF points. PDFStatment resets and advances it, so a value left over from
    ''' one export has no effect on the next.
    ''' </summary>
    Private xPos As Single
    Private yPos As Single
    ''' <summary>
    ''' Counter reset before each print run. PDFStatment declares its own local x, so it never reads
    ''' or changes this field.
    ''' </summary>
    Private x As Integer

#End Region

    ''' <summary>
    ''' Matching on the combo text is exact, so any unlisted text does nothing. PENDING and
    ''' DOCTORWISE STATEMENT both call LoadPending.
    ''' </summary>
    Private Sub BtnView_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnView.Click
        If cboType.Text = "DAILY STATEMENT" Then
            Call LoadDailySTT()
        ElseIf cboType.Text = "CANCELLED BILLS" Then
            ' With the party cleared, a later PDF export names its file after the report type
            ' instead of a party.
            cboParty.Text = ""
            Call LoadCancelled()
        ElseIf cboType.Text = "DEPARTMENT" Then
            ' A department report is only loaded once a party is chosen; otherwise the grid keeps
            ' its previous contents.
            If cboParty.Text <> "" Then Call LoadDepartment()
        ElseIf cboType.Text = "PENDING" Then
            Call LoadPending()
        ElseIf cboType.Text = "DOCTORWISE STATEMENT" Then
            Call LoadPending()
        ElseIf cboType.Text = "AGENT WISE" Then
            Call LoadAgentWise()
        ElseIf cboType.Text = "PAYMENTS" Then
            Call LoadPayments()
        ElseIf cboType.Text = "PURCHASES" Then
            Call LoadPurchases()
        ElseIf cboType.Text = "PURCHASES - DETAILED" Then
            Call LoadPurchasesDetailed()
        ElseIf cboType.Text = "RECEIPTS" Then
            Call LoadReceipts()
        ElseIf cboType.Text = "TESTS BILLED" Then
            Call LoadTestsWise("BILLED")
        ElseIf cboType.Text = "TESTS PROCESSED" Then
            Call LoadTestsWise("PROCESSED")
        End If
    End Sub

#Region "PDF Statment"
    Private Sub PDFStatment()

        ' Each row adds 15 before it is drawn, so the first row's text sits at 35 and its box
        ' spans 25 to 40.
        yPos = 20
        Dim crush As XSolidBrush

        Dim doc As New PdfDocument()
        doc.Info.Title = "Created with EasyLab"

        Dim p As PdfPage
        Dim gfx As XGraphics
        Dim myfont As XFont
        Dim myfont1 As XFont

        Dim rptfontname As String = mdiform.rptFontname
        ' Body text is two points below the configured report size, and myfont1 adds those two
        ' back for the title row. With a configured size of 10, cells use 8 and the title uses 10.
        Dim rptfontsize As Integer = mdiform.rptFontsize - 2
        Dim filename As String
        Dim movenextletter As Integer = 0
        myfont = New XFont(rptfontname, rptfontsize)
        myfont1 = New XFont(rptfontname, rptfontsize + 2)

        p = doc.AddPage()
        p.Size = PageSize.A4
        p.Orientation = PageOrientation.Landscape
        gfx = XGraphics.FromPdfPage(p)
        Dim rect As XRect
        Dim col As XSize
        Dim x As Single
        Dim c, r As Integer
        Dim MyRowText() As String
        Dim strText As String

        For r = 0 To DataGridView1.Rows.Count - 1
            yPos = yPos + 15
            ' Row background colours set by the loaders act as markers: DimGray is a grey-shaded
            ' bold row, AliceBlue and Beige are shaded rows, and anything else gets only a silver
            ' outline.
            If DataGridView1.Rows(r).DefaultCellStyle.BackColor = Color.DimGray Then
                myfont = New XFont(rptfontname, rptfontsize, XFontStyle.Bold)
                rect = New XRect(25, yPos - 10, 780, 15)
                crush = New XSolidBrush(System.Drawing.Color.LightGray)
                gfx.DrawRectangle(Pens.Silver, crush, rect)
                ' Only the first DimGray row is turned into one title string made from its first
                ' five cells. Later DimGray rows are shaded, but their cells are drawn one by one.
                If r = 0 Then
                    strText = DataGridView1.Rows(r).Cells(0).Value & "  " & DataGridView1.Rows(r).Cells(1).Value & "  " & DataGridView1.Rows(r).Cells(2).Value & "  " & DataGridView1.Rows(r).Cells(3).Value & " " & DataGridView1.Rows(r).Cells(4).Value
                    Dim pagewidth As Double = 300.0
                    col = gfx.MeasureString(strText, myfont)
                    x = Convert.ToSingle(pagewidth - (col.Width / 2))
                Else
                    strText = ""
                End If
            ElseIf DataGridView1.Rows(r).DefaultCellStyle.BackColor = Color.AliceBlue Then
                myfont = New XFont(rptfontname, rptfontsize, XFontStyle.Bold)
                rect = New XRect(25, yPos - 10, 780, 15)
                crush = New XSolidBrush(System.Drawing.Color.AliceBlue)
                gfx.DrawRectangle(Pens.Silver, crush, rect)
                strText = ""
            ElseIf DataGridView1.Rows(r).DefaultCellStyle.BackColor = Color.Beige Then
                myfont = New XFont(rptfontname, rptfontsize, XFontStyle.Regular)
                rect = New XRect(25, yPos - 10, 780, 15)
                crush = New XSolidBrush(System.Drawing.Color.Beige)
                gfx.DrawRectangle(Pens.Silver, crush, rect)
                strText = ""
            Else
                myfont = New XFont(rptfontname, rptfontsize)
                gfx.DrawRectangle(Pens.Silver, 25, yPos - 10, 780, 15)
                strText = ""
            End If


            For c = 0 To DataGridView1.ColumnCount - 1

                ' A non-empty title string replaces the per-column layout for that row, and it is
                ' drawn at x 30 in the larger font.
                If strText <> "" Then
                    gfx.DrawString(strText, myfont1, Brushes.Black, 30, yPos)
                Else
                    ' Columns 0 to 3 are left-aligned at fixed offsets 30, 90, 150 and 300.
                    ' Columns past 7 are never drawn.
                    If c = 0 Then
                        xPos = 30
                        If DataGridView1.Rows(r).Cells(c).Value <> Nothing Then
                            gfx.DrawString(DataGridView1.Rows(r).Cells(c).Value, myfont, Brushes.Black, xPos, yPos)
                        End If
                    ElseIf c = 1 Then
                        xPos = 90
                        If DataGridView1.Rows(r).Cells(c).Value <> Nothing Then
                            gfx.DrawString(DataGridView1.Rows(r).Cells(c).Value, myfont, Brushes.Black, xPos, yPos)
                        End If
                    ElseIf c = 2 Then
                        xPos = 150
                        If DataGridView1.Rows(r).Cells(c).Value <> Nothing Then
                            gfx.DrawString(DataGridView1.Rows(r).Cells(c).Value, myfont, Brushes.Black, xPos, yPos)
                        End If
                    ElseIf c = 3 Then
                        xPos = 300
                        If DataGridView1.Rows(r).Cells(c).Value <> Nothing Then
                            gfx.DrawString(DataGridView1.Rows(r).Cells(c).Value, myfont, Brushes.Black, xPos, yPos)
                        End If
                    ElseIf c = 4 Then
                        ' Columns 4 to 7 are right-aligned: the measured text width is subtracted
                        ' from the right edge (550, 630, 710, 780). If "1,250.00" measures 40
                        ' points, it starts at 510 and ends at 550.
                        xPos = 550
                        ' Only positive values are reformatted with two decimals. Zero, negative
                        ' or non-numeric text (Val gives 0 for "abc") is drawn exactly as stored,
                        ' if present.
                        If Val(DataGridView1.Rows(r).Cells(c).Value) > 0 Then
                            gfx.DrawString(FormatNumber(Val(DataGridView1.Rows(r).Cells(c).Value), 2), myfont, Brushes.Black, xPos - gfx.MeasureString(FormatNumber(Val(DataGridView1.Rows(r).Cells(c).Value), 2), myfont).Width, yPos)
                        Else
                            If DataGridView1.Rows(r).Cells(c).Value <> Nothing Then gfx.DrawString(DataGridView1.Rows(r).Cells(c).Value, myfont, Brushes.Black, xPos - gfx.MeasureString(DataGridView1.Rows(r).Cells(c).Value, myfont).Width, yPos)
                        End If
                    ElseIf c = 5 Then
                        xPos = 630
                        If Val(DataGridView1.Rows(r).Cells(c).Value) > 0 Then
                            gfx.DrawString(FormatNumber(Val(DataGridView1.Rows(r).Cells(c).Value), 2), myfont, Brushes.Black, xPos - gfx.MeasureString(FormatNumber(Val(DataGridView1.Rows(r).Cells(c).Value), 2), myfont).Width, yPos)
                        Else
                            If DataGridView1.Rows(r).Cells(c).Value <> Nothing Then gfx.DrawString(DataGridView1.Rows(r).Cells(c).Value, myfont, Brushes.Black, xPos - gfx.MeasureString(DataGridView1.Rows(r).Cells(c).Value, myfont).Width, yPos)
                        End If
                    ElseIf c = 6 Then
                        xPos = 710
                        If Val(DataGridView1.Rows(r).Cells(c).Value) > 0 Then
                            gfx.DrawString(FormatNumber(Val(DataGridView1.Rows(r).Cells(c).Value), 2), myfont, Brushes.Black, xPos - gfx.MeasureString(FormatNumber(Val(DataGridView1.Rows(r).Cells(c).Value), 2), myfont).Width, yPos)
                        Else
                            If DataGridView1.Rows(r).Cells(c).Value <> Nothing Then gfx.DrawString(DataGridView1.Rows(r).Cells(c).Value, myfont, Brushes.Black, xPos - gfx.MeasureString(DataGridView1.Rows(r).Cells(c).Value, myfont).Width, yPos)
                        End If
                    ElseIf c = 7 Then
                        xPos = 780

                        If Val(DataGridView1.Rows(r).Cells(c).Value) > 0 Then
                            gfx.DrawString(FormatNumber(Val(DataGridView1.Rows(r).Cells(c).Value), 2), myfont, Brushes.Black, xPos - gfx.MeasureString(FormatNumber(Val(DataGridView1.Rows(r).Cells(c).Value), 2), myfont).Width, yPos)
                        Else
                            If DataGridView1.Rows(r).Cells(c).Value <> Nothing Then gfx.DrawString(DataGridView1.Rows(r).Cells(c).Value, myfont, Brushes.Black, xPos - gfx.MeasureString(DataGridView1.Rows(r).Cells(c).Value, myfont).Width, yPos)
                        End If
                    End If
                End If
            Next

            ' A new page starts once the cursor reaches 540 and rows remain. Testing against the
            ' last row avoids adding an empty trailing page. The next row then lands at 55.
            If yPos >= 540 AndAlso r < DataGridView1.Rows.Count - 1 Then
                yPos = 40
                p = doc.AddPage()
                p.Size = PageSize.A4
                p.Orientation = PageOrientation.Landscape
                gfx = XGraphics.FromPdfPage(p)
            End If

        Next
        If cboParty.Text <> "" Then
            ' Splitting on invalid file-name characters and joining with underscores turns a party
            ' such as "A/B" into "A_B". Both dates use dd-MMM-yyyy.
            filename = My.Computer.FileSystem.SpecialDirectories.Desktop & "\" & String.Join("_", cboParty.Text.Split(Path.GetInvalidFileNameChars())) & "-" & Format(DtpFromDate.Value, "dd-MMM-yyyy") & "-To-" & Format(DtpToDate.Value, "dd-MMM-yyyy") & ".pdf"
        Else
            ' The report type text is used in the file name as it stands, with no character
            ' replacement.
            filename = My.Computer.FileSystem.SpecialDirectories.Desktop & "\" & cboType.Text & "-" & Format(DtpFromDate.Value, "dd-MMM-yyyy") & "-To-" & Format(DtpToDate.Value, "dd-MMM-yyyy") & ".pdf"

        End If

        doc.Save(filename)
        MsgBox("File Saved to - " & My.Computer.FileSystem.SpecialDirectories.Desktop)

    End Sub
#End Region

    Private Sub BtnExport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnExport.Click
        PDFStatment()
    End Sub

    ''' <summary>
    ''' Releases a COM reference and forces a collection. Any failure in the release is swallowed.
    ''' Setting obj to Nothing only clears this ByVal parameter, not the caller's variable.
    ''' </summary>
    Private Sub releaseObject(ByVal obj As Object)
        Try
            System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            GC.Collect()
        End Try
    End Sub

    ''' <summary>
    ''' Returns only the padding, not the value: Value "AB" with sLen 5 gives three spaces. When
    ''' Value is already sLen characters or longer, the loop does not run and the result is an empty
    ''' string.
    ''' </summary>
    Public Function vSpace(ByVal Value As String, ByVal sLen As Integer) As String
        Dim Temp As String = ""
        For i As Integer = 1 To sLen - Len(Value)
            Temp = Temp & " "
        Next
        Return Temp
    End Function

    Private Sub BtnPrint_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnPrint.Click
        x = 0
        ' Print raises the document's PrintPage events, which do the drawing, so x must start at 0
        ' for every run.
        PrintDocument1.Print()
    End Sub

    ''' <summary>
    ''' Uses the late-bound WScript.Network COM object. Any failure, such as an unknown printer name
    ''' or the object not being creatable, is reported as False instead of thrown.
    ''' </summary>
    Public Function SetDefaultPrinter(ByVal strPrinterName As String) As Boolean
        Try
            ' Set strPrinterName as the default printer    
            Dim objNetwork As Object = CreateObject("WScript.Network")
            objNetwork.SetDefaultPrinter(strPrinterName)
            Return True
        Catch
            Return False
        End Try
    End Function

    Private Sub chkDetailed_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkDetailed.CheckedChanged
        ' Changing the detail option immediately reloads the grid for the currently selected
        ' report type.
        BtnView.PerformClick()
    End Sub

End Class
