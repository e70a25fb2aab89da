Imports System.Drawing
Imports System.Drawing.Printing

Partial Public Class customer1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws the whole bill on one page, and only when ActBillNumber is set. All x positions assume
    ''' a 280-pixel-wide printable strip with its centre at 140.
    ''' </summary>
    Private Sub PrintThermalBill_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs) Handles PrintThermalBill.PrintPage
        Dim Age As String
        If ActBillNumber <> "" Then
            Dim X As Single
            ' tMargin is a field, so it must be reset here or a reprint would start below the
            ' previous page's last line.
            tMargin = 0 'intial margin
            ' Each "|"-separated part of the lab name is its own centred line, 25 pixels apart.
            ' For example, a part 100 wide is drawn at X = 140 - 50 = 90.
            For Each line As String In mdiform.LabName.Split("|")
                Dim size As SizeF = e.Graphics.MeasureString(line, NFont)
                'center the line
                X = (280 / 2) - (size.Width / 2)
                e.Graphics.DrawString(line, NFont, Brushes.Black, X, tMargin)
                tMargin = tMargin + 25
            Next
            For Each line As String In mdiform.LabAddress.Split("|")
                Dim size As SizeF = e.Graphics.MeasureString(line, pFont)
                'center the line
                X = (280 / 2) - (size.Width / 2)
                e.Graphics.DrawString(line, pFont, Brushes.Black, X, tMargin)
                tMargin = tMargin + 15 ' move the margin downward 15 pixels
            Next
            Dim bsize As SizeF = e.Graphics.MeasureString(mdiform.LabTel, pFont)
            'center the line
            X = (280 / 2) - (bsize.Width / 2)
            e.Graphics.DrawString(mdiform.LabTel, pFont, Brushes.Black, X, tMargin)
            tMargin = tMargin + 25
            e.Graphics.DrawLine(Pens.Black, 0, tMargin, 300, tMargin)
            tMargin = tMargin + 5
            ' Labels sit at x=0, the colon at 60 and the value at 66, and the later rows keep
            ' these columns.
            e.Graphics.DrawString(mdiform.BillNo, pFont, Brushes.Black, 0, tMargin)
            e.Graphics.DrawString(": ", pFont, Brushes.Black, 60, tMargin)
            e.Graphics.DrawString(ActBillNumber, bFont, Brushes.Black, 66, tMargin)
            ' This stamps the time of printing, not the time the bill was saved.
            e.Graphics.DrawString(Format(Now(), "dd-MMM-yyyy hh:mm tt"), sFont, Brushes.Black, 160, tMargin)
            tMargin = tMargin + 20
            e.Graphics.DrawString(mdiform.PName, pFont, Brushes.Black, 0, tMargin)
            e.Graphics.DrawString(": ", pFont, Brushes.Black, 60, tMargin)
            Dim sex As String
            If male.Checked = True Then
                sex = "Male"
            Else
                sex = "Female"
            End If
            ' The age shows only when it reads as a nonzero number, so "0" or text prints no
            ' years.
            If (Val(Trim(CusAge.Text)) <> 0) Then
                Age = Trim(CusAge.Text) & "Yrs"
            Else
                Age = ""
            End If
            Dim month As String
            If (Trim(CusMonth.Text) <> "") Then
                month = Trim(CusMonth.Text)
            Else
                month = ""
            End If
            ' Val of an empty or non-numeric age is 0, so a blank age also marks the patient as a
            ' child. This only ever sets IsChild to True and never clears it.
            If Val(CusAge.Text) <= 10 Then
                Me.IsChild = True
            End If
            ' A label over 26 characters switches to sbFont, dropped 2 pixels, so the longer text
            ' still fits after the value column at 66.
            If Len(CusName.Text & " (" & Age & month & "/" & sex & ")") > 26 Then
                e.Graphics.DrawString(CusName.Text & " (" & Age & month & "/" & sex & ")", sbFont, Brushes.Black, 66, tMargin + 2)
            Else
                e.Graphics.DrawString(CusName.Text & " (" & Age & month & "/" & sex & ")", bFont, Brushes.Black, 66, tMargin)
            End If
            If (CusMob.Text <> "") Then
                tMargin = tMargin + 20
                e.Graphics.DrawString(mdiform.Phone, pFont, Brushes.Black, 0, tMargin)
                e.Graphics.DrawString(": ", pFont, Brushes.Black, 60, tMargin)
                e.Graphics.DrawString(CusMob.Text, bFont, Brushes.Black, 66, tMargin)
            End If
            tMargin = tMargin + 20
            e.Graphics.DrawString(mdiform.RefBy, pFont, Brushes.Black, 0, tMargin)
            e.Graphics.DrawString(": ", pFont, Brushes.Black, 60, tMargin)
            If Len(cbodr.Text) > 26 Then
                e.Graphics.DrawString(cbodr.Text, sFont, Brushes.Black, 66, tMargin + 2)
            Else
                e.Graphics.DrawString(cbodr.Text, pFont, Brushes.Black, 66, tMargin)
            End If
            tMargin = tMargin + 20
            e.Graphics.DrawLine(Pens.Black, 0, tMargin, 300, tMargin)
            tMargin = tMargin + 5
            e.Graphics.DrawString(mdiform.TestName, bFont, Brushes.Black, 0, tMargin)
            e.Graphics.DrawString("RATE", bFont, Brushes.Black, 230, tMargin)
            tMargin = tMargin + 25
            e.Graphics.DrawLine(Pens.Black, 0, tMargin, 300, tMargin)
            Dim stm, hgh, lnCnt As Integer
            ' stm starts 20 above the line because the loop adds hgh before drawing. For example,
            ' tMargin 200 gives a first row at 205.
            stm = tMargin - 20
            hgh = 25
            lnCnt = 0
            ' Rows from StartTest onward are drawn 25 pixels apart with no page break. Cell 2
            ' holds the test name and cell 3 the rate, right-aligned to 280.
            For i As Integer = StartTest To DGW1.RowCount - 1
                stm = stm + hgh
                If Len(DGW1.Rows(i).Cells(2).Value) > 30 Then
                    e.Graphics.DrawString(DGW1.Rows(i).Cells(2).Value, sFont, Brushes.Black, 0, stm + 2)
                Else
                    e.Graphics.DrawString(DGW1.Rows(i).Cells(2).Value, pFont, Brushes.Black, 0, stm)
                End If
                e.Graphics.DrawString(DGW1.Rows(i).Cells(3).Value, pFont, Brushes.Black, 280 - e.Graphics.MeasureString(DGW1.Rows(i).Cells(3).Value, pFont).Width, stm)
            Next
            ' stm still holds the last row's top, so this skips that row's height plus a 15-pixel
            ' gap.
            stm = stm + hgh + 15
            e.Graphics.DrawLine(Pens.Black, 0, stm, 300, stm)
            stm = stm + 5
            e.Graphics.DrawString(mdiform.Total, bFont, Brushes.Black, 80, stm)
            e.Graphics.DrawString(TxtTotal.Text, bFont, Brushes.Black, 280 - e.Graphics.MeasureString(TxtTotal.Text, bFont).Width, stm)
            ' With a discount the block has five rows (100 pixels); without one it has only
            ' Advance and Balance (60 pixels).
            If Val(TxtDiscount.Text) > 0 Then
                e.Graphics.DrawString(mdiform.Discount, bFont, Brushes.Black, 80, stm + 20)
                e.Graphics.DrawString(TxtDiscount.Text, bFont, Brushes.Black, 280 - e.Graphics.MeasureString(TxtDiscount.Text, bFont).Width, stm + 20)
                e.Graphics.DrawString(mdiform.GTotal, bFont, Brushes.Black, 80, stm + 40)
                e.Graphics.DrawString(GTotal.Text, bFont, Brushes.Black, 280 - e.Graphics.MeasureString(GTotal.Text, bFont).Width, stm + 40)
                e.Graphics.DrawString(mdiform.Advance, bFont, Brushes.Black, 80, stm + 60)
                ' Commas are stripped because Val stops at the first comma: "1,200" would read as
                ' 1. The amount paid is cash plus card.
                e.Graphics.DrawString(FormatNumber(Val(txtAdv.Text.Replace(",", "")) + Val(txtCard.Text.Replace(",", "")), 2), bFont, Brushes.Black, 280 - e.Graphics.MeasureString(FormatNumber(Val(txtAdv.Text.Replace(",", "")) + Val(txtCard.Text.Replace(",", "")), 2), pFont).Width, stm + 60)
                e.Graphics.DrawString(mdiform.Balance, bFont, Brushes.Black, 80, stm + 80)
                e.Graphics.DrawString(TxtBalance.Text, bFont, Brushes.Black, 280 - e.Graphics.MeasureString(TxtBalance.Text, bFont).Width, stm + 80)
                stm = stm + 100
            Else
                e.Graphics.DrawString("Advance", bFont, Brushes.Black, 80, stm + 20)
                e.Graphics.DrawString(FormatNumber(Val(txtAdv.Text.Replace(",", "")) + Val(txtCard.Text.Replace(",", "")), 2), bFont, Brushes.Black, 280 - e.Graphics.MeasureString(FormatNumber(Val(txtAdv.Text.Replace(",", "")) + Val(txtCard.Text.Replace(",", "")), 2), pFont).Width, stm + 20)
                e.Graphics.DrawString("Balance", bFont, Brushes.Black, 80, stm + 40)
                e.Graphics.DrawString(TxtBalance.Text, bFont, Brushes.Black, 280 - e.Graphics.MeasureString(TxtBalance.Text, bFont).Width, stm + 40)
                stm = stm + 60
            End If
            e.Graphics.DrawLine(Pens.Black, 0, stm, 300, stm)
            e.Graphics.PageUnit = GraphicsUnit.Inch
        End If
    End Sub
End Class
