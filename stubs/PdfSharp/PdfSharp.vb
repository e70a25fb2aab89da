' Stand-in for PDFsharp 1.5 (GDI+ build), which no registry serves: only the members the program
' calls, in PDFsharp's own namespaces. It writes real PDF files by handing on to PdfSharpCore.
' As in the GDI+ build, System.Drawing pens, brushes, colours, images and rectangles are taken
' where XPen, XBrush, XColor, XImage and XRect are asked for.
Namespace PdfSharp

    Public Enum PageSize
        A4 = PdfSharpCore.PageSize.A4
    End Enum

    Public Enum PageOrientation
        Portrait = PdfSharpCore.PageOrientation.Portrait
        Landscape = PdfSharpCore.PageOrientation.Landscape
    End Enum

End Namespace

Namespace PdfSharp.Pdf

    Public Class PdfDocument
        Friend ReadOnly Core As New PdfSharpCore.Pdf.PdfDocument

        ''' <summary>
        ''' Info hands back PdfSharpCore's own information object here, where PDFsharp returns a
        ''' PdfSharp.Pdf.PdfDocumentInformation. Because it belongs to the wrapped document,
        ''' whatever is set on it is what Save writes.
        ''' </summary>
        Public ReadOnly Property Info As PdfSharpCore.Pdf.PdfDocumentInformation
            Get
                Return Core.Info
            End Get
        End Property

        Public ReadOnly Property PageCount As Integer
            Get
                Return Core.PageCount
            End Get
        End Property

        Public Function AddPage() As PdfPage
            Return New PdfPage With {.Core = Core.AddPage()}
        End Function

        Public Sub Save(path As String)
            Core.Save(path)
        End Sub
    End Class

    Public Class PdfPage
        Friend Core As PdfSharpCore.Pdf.PdfPage

        Public Property Size As PageSize
            Get
                Return Core.Size
            End Get
            Set(value As PageSize)
                Core.Size = value
            End Set
        End Property

        Public Property Orientation As PageOrientation
            Get
                Return Core.Orientation
            End Get
            Set(value As PageOrientation)
                Core.Orientation = value
            End Set
        End Property
    End Class

End Namespace

Namespace PdfSharp.Drawing

    <Flags>
    Public Enum XFontStyle
        Regular = 0
        Bold = 1
        Italic = 2
        Underline = 4
    End Enum

    Public Class XFont
        Friend ReadOnly Core As PdfSharpCore.Drawing.XFont

        Public Sub New(familyName As String, emSize As Double, Optional style As XFontStyle = XFontStyle.Regular)
            Core = New PdfSharpCore.Drawing.XFont(familyName, emSize, CType(style, PdfSharpCore.Drawing.XFontStyle))
        End Sub
    End Class

    ''' <summary>
    ''' Width and Height are plain public fields in this stub, where PDFsharp's XSize has them as
    ''' properties. Code that only reads or sets them behaves the same either way.
    ''' </summary>
    Public Structure XSize
        Public Width As Double
        Public Height As Double
    End Structure

    Public Structure XRect
        ''' <summary>
        ''' X, Y, Width and Height are public fields here, where PDFsharp's XRect exposes them as
        ''' properties. Reads and writes behave alike.
        ''' </summary>
        Public X, Y, Width, Height As Double

        Public Sub New(x As Double, y As Double, width As Double, height As Double)
            Me.X = x : Me.Y = y : Me.Width = width : Me.Height = height
        End Sub

        Public Shared Widening Operator CType(r As Rectangle) As XRect
            Return New XRect(r.X, r.Y, r.Width, r.Height)
        End Operator

        Friend Function Core() As PdfSharpCore.Drawing.XRect
            Return New PdfSharpCore.Drawing.XRect(X, Y, Width, Height)
        End Function
    End Structure

    Public Structure XColor
        Friend Color As Color

        Public Shared Function FromArgb(color As Color) As XColor
            Return New XColor With {.Color = color}
        End Function

        Public Shared Widening Operator CType(color As Color) As XColor
            Return FromArgb(color)
        End Operator

        Friend Function Core() As PdfSharpCore.Drawing.XColor
            Return PdfSharpCore.Drawing.XColor.FromArgb(Color.A, Color.R, Color.G, Color.B)
        End Function
    End Structure

    Public MustInherit Class XBrush
        Friend Core As PdfSharpCore.Drawing.XBrush

        ' A System.Drawing brush other than a SolidBrush paints black.
        Public Shared Widening Operator CType(brush As Brush) As XBrush
            Return New XSolidBrush(If(TryCast(brush, SolidBrush)?.Color, Color.Black))
        End Operator
    End Class

    Public Class XSolidBrush
        Inherits XBrush

        Public Sub New(color As XColor)
            Core = New PdfSharpCore.Drawing.XSolidBrush(color.Core())
        End Sub
    End Class

    Public NotInheritable Class XBrushes
        Public Shared ReadOnly Property Black As XSolidBrush = New XSolidBrush(Color.Black)
    End Class

    Public Class XPen
        Friend Core As PdfSharpCore.Drawing.XPen

        Public Shared Widening Operator CType(pen As Pen) As XPen
            Return New XPen With {.Core = New PdfSharpCore.Drawing.XPen(XColor.FromArgb(pen.Color).Core(), pen.Width)}
        End Operator
    End Class

    Public Class XImage
        Friend Core As PdfSharpCore.Drawing.XImage

        ' The image goes over as PNG bytes, read when PdfSharpCore asks for them.
        Public Shared Widening Operator CType(image As Image) As XImage
            Dim png As New IO.MemoryStream
            image.Save(png, Imaging.ImageFormat.Png)
            Dim bytes = png.ToArray()
            Return New XImage With {.Core = PdfSharpCore.Drawing.XImage.FromStream(Function() New IO.MemoryStream(bytes))}
        End Operator
    End Class

    Public Class XGraphics
        Private Core As PdfSharpCore.Drawing.XGraphics

        Public Shared Function FromPdfPage(page As PdfSharp.Pdf.PdfPage) As XGraphics
            Return New XGraphics With {.Core = PdfSharpCore.Drawing.XGraphics.FromPdfPage(page.Core)}
        End Function

        Public ReadOnly Property PageSize As XSize
            Get
                Return New XSize With {.Width = Core.PageSize.Width, .Height = Core.PageSize.Height}
            End Get
        End Property

        Public Function MeasureString(text As String, font As XFont) As XSize
            Dim s = Core.MeasureString(text, font.Core)
            Return New XSize With {.Width = s.Width, .Height = s.Height}
        End Function

        Public Sub DrawString(text As String, font As XFont, brush As XBrush, x As Double, y As Double)
            Core.DrawString(text, font.Core, brush.Core, x, y)
        End Sub

        Public Sub DrawLine(pen As XPen, x1 As Double, y1 As Double, x2 As Double, y2 As Double)
            Core.DrawLine(pen.Core, x1, y1, x2, y2)
        End Sub

        Public Sub DrawRectangle(pen As XPen, x As Double, y As Double, width As Double, height As Double)
            Core.DrawRectangle(pen.Core, x, y, width, height)
        End Sub

        Public Sub DrawRectangle(pen As XPen, brush As XBrush, rect As XRect)
            Core.DrawRectangle(pen.Core, brush.Core, rect.Core())
        End Sub

        Public Sub DrawRectangle(brush As XBrush, rect As XRect)
            Core.DrawRectangle(brush.Core, rect.Core())
        End Sub

        Public Sub DrawImage(image As XImage, x As Double, y As Double, width As Double, height As Double)
            Core.DrawImage(image.Core, x, y, width, height)
        End Sub
    End Class

End Namespace
