' Stand-in for Spire.Barcode (a commercial library no registry serves): only the members the
' program uses. It draws a real Code 128 barcode of Data by handing on to ZXing.Net.
Namespace Spire.Barcode

    Public Enum CheckSumMode
        Auto = 0
        ForceEnable = 1
        ForceDisable = 2
    End Enum

End Namespace

Namespace Spire.Barcode.Forms

    Public Class BarCodeControl
        Inherits Control

        Public Property BarHeight As Single = 10
        Public Property BorderColor As Color = Color.White
        Public Property BorderWidth As Single
        Public Property Data As String = ""
        Public Property Data2D As String = ""
        Public Property DpiX As Single = 96
        Public Property DpiY As Single = 96
        Public Property ImageHeight As Single = 50
        Public Property ImageWidth As Single = 120
        Public Property Rotate As Single
        Public Property ShowText As Boolean = True
        Public Property ShowTextOnBottom As Boolean = True
        Public Property SupSpace As Single
        Public Property TextFont As Font = New Font("Arial", 9)
        Public Property TopText As String = ""
        Public Property TopTextFont As Font = New Font("Arial", 9)
        Public Property UseChecksum As CheckSumMode
        Public Property WideNarrowRatio As Single
        Public Property XYRatio As Single
        Public Property Y As Single

        ''' <summary>The barcode of Data as an image of ImageWidth x ImageHeight pixels, its text under it when ShowText.</summary>
        Public Function GenerateImage() As Image
            Dim width As Integer = Math.Max(CInt(ImageWidth), 20)
            Dim height As Integer = Math.Max(CInt(ImageHeight), 10)
            Dim textHeight As Integer = If(ShowText, TextFont.Height, 0)
            Dim writer As New ZXing.BarcodeWriter With {
                .Format = ZXing.BarcodeFormat.CODE_128,
                .Options = New ZXing.Common.EncodingOptions With {.Width = width, .Height = Math.Max(height - textHeight, 5), .Margin = 0, .PureBarcode = True}
            }
            Dim bars As Bitmap = writer.Write(If(Data = "", " ", Data))
            Dim img As New Bitmap(width, height)
            Using g As Graphics = Graphics.FromImage(img)
                g.Clear(Color.White)
                g.DrawImage(bars, 0, 0, width, height - textHeight)
                If ShowText Then
                    Dim size As SizeF = g.MeasureString(Data, TextFont)
                    g.DrawString(Data, TextFont, Brushes.Black, (width - size.Width) / 2, height - textHeight)
                End If
            End Using
            bars.Dispose()
            If Rotate = 90 Then img.RotateFlip(RotateFlipType.Rotate90FlipNone)
            If Rotate = 270 Then img.RotateFlip(RotateFlipType.Rotate270FlipNone)
            Return img
        End Function

        Public Sub SaveToFile(ByVal fileName As String)
            ' Written through a managed stream, so a path with backslashes lands where File looks for
            ' it (MONO_IOMAP maps only managed file access), and once more by GDI+ under the name as
            ' given, which is where Image.FromFile (GDI+, unmapped) looks for it.
            Using img As Image = GenerateImage(), file As IO.FileStream = IO.File.Create(fileName)
                img.Save(file, System.Drawing.Imaging.ImageFormat.Jpeg)
                img.Save(fileName, System.Drawing.Imaging.ImageFormat.Jpeg)
            End Using
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            Using img As Image = GenerateImage()
                e.Graphics.DrawImage(img, 0, 0)
            End Using
        End Sub
    End Class

End Namespace
