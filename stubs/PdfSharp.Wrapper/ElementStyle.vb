' Stand-in for the PdfSharp.Wrapper flow-document library (not served), written from the project's callers:
' the style kinds, anchors, margins and paper kinds a flow document lays out with.
Imports iTextSharp.text

Namespace PdfSharp.Wrapper

    ''' <summary>Where an element sits: the plain names align horizontally at the top, the Middle* names also centre vertically.</summary>
    Public Enum ElementAnchor
        Left
        Middle
        Right
        MiddleLeft
        MiddleCenter
        MiddleRight
    End Enum

    Public Enum ElementFontStyle
        Regular = 0
    End Enum

    Public Enum ElementPaperKind
        Letter
    End Enum

    Public Enum FlowDocumentMimeType
        Pdf
    End Enum

    ''' <summary>Space around an element in points; one value gives the same space on all four sides.</summary>
    <Serializable>
    Public Class ElementThickness
        Public Sub New(uniformLength As Double)
            Left = uniformLength
            Top = uniformLength
            Right = uniformLength
            Bottom = uniformLength
        End Sub

        Public ReadOnly Property Left As Double
        Public ReadOnly Property Top As Double
        Public ReadOnly Property Right As Double
        Public ReadOnly Property Bottom As Double
    End Class

    Public Interface IElementPageStyle
        ''' <summary>Page width less the left and right margins, in points.</summary>
        ReadOnly Property ClientAreaWidth As Double
    End Interface

    ''' <summary>
    ''' A named style. The document hands out the ID when it creates the style; tables, rows, columns and
    ''' cells refer to styles by that ID and the document looks them up when it renders.
    ''' </summary>
    <Serializable>
    Public Class ElementStyle
        Friend Sub New(id As String)
            Me.ID = id
        End Sub

        Public ReadOnly Property ID As String

        ''' <summary>Fills the area of the row or cell the style is applied to.</summary>
        Public Property BackgroundColor As Drawing.Color?

        Friend Shared Function ToBaseColor(color As Drawing.Color?) As BaseColor
            If color.HasValue Then Return New BaseColor(color.Value.R, color.Value.G, color.Value.B)
            Return Nothing
        End Function

        Friend Shared Function HorizontalAlignment(anchor As ElementAnchor) As Integer
            Select Case anchor
                Case ElementAnchor.Middle, ElementAnchor.MiddleCenter
                    Return Element.ALIGN_CENTER
                Case ElementAnchor.Right, ElementAnchor.MiddleRight
                    Return Element.ALIGN_RIGHT
                Case Else
                    Return Element.ALIGN_LEFT
            End Select
        End Function

        Friend Shared Function VerticalAlignment(anchor As ElementAnchor) As Integer
            Select Case anchor
                Case ElementAnchor.MiddleLeft, ElementAnchor.MiddleCenter, ElementAnchor.MiddleRight
                    Return Element.ALIGN_MIDDLE
                Case Else
                    Return Element.ALIGN_TOP
            End Select
        End Function
    End Class

    ''' <summary>Text style of a cell or paragraph: anchor, font and the margin kept around the text.</summary>
    <Serializable>
    Friend Class ElementParagraphStyle
        Inherits ElementStyle

        Friend Sub New(id As String, anchor As ElementAnchor, fontFamily As String, fontSize As Double?, fontStyle As ElementFontStyle, foregroundColor As Drawing.Color?, margin As ElementThickness)
            MyBase.New(id)
            Me.Anchor = anchor
            Me.FontFamily = fontFamily
            Me.FontSize = fontSize
            Me.FontStyle = fontStyle
            Me.ForegroundColor = foregroundColor
            Me.Margin = margin
        End Sub

        Friend ReadOnly Property Anchor As ElementAnchor
        Friend ReadOnly Property FontFamily As String
        Friend ReadOnly Property FontSize As Double?
        Friend ReadOnly Property FontStyle As ElementFontStyle
        Friend ReadOnly Property ForegroundColor As Drawing.Color?
        Friend ReadOnly Property Margin As ElementThickness

        ''' <summary>Helvetica when no family is named; heading rows make the text bold.</summary>
        Friend Function CreateFont(bold As Boolean) As Font
            Dim family As String = If(String.IsNullOrWhiteSpace(FontFamily), FontFactory.HELVETICA, FontFamily)
            Dim style As Integer = CInt(FontStyle) Or If(bold, Font.BOLD, Font.NORMAL)
            Dim size As Single = CSng(If(FontSize > 0.0, FontSize.Value, 10.0))
            Dim color As BaseColor = ToBaseColor(ForegroundColor)
            Return If(color Is Nothing, FontFactory.GetFont(family, size, style), FontFactory.GetFont(family, size, style, color))
        End Function
    End Class

    ''' <summary>
    ''' Table style: anchor within the page, whether the table repeats as a page header or footer (on every
    ''' page or on the first page only), its width (the client area width when not given) and whether it
    ''' must be kept on one page.
    ''' </summary>
    <Serializable>
    Friend Class ElementTableStyle
        Inherits ElementStyle

        Friend Sub New(id As String, anchor As ElementAnchor, isHeaderElement As Boolean, isFooterElement As Boolean, isFirstPageOnlyElement As Boolean, width As Double?, keepTogether As Boolean)
            MyBase.New(id)
            Me.Anchor = anchor
            Me.IsHeaderElement = isHeaderElement
            Me.IsFooterElement = isFooterElement
            Me.IsFirstPageOnlyElement = isFirstPageOnlyElement
            Me.Width = width
            Me.KeepTogether = keepTogether
        End Sub

        Friend ReadOnly Property Anchor As ElementAnchor
        Friend ReadOnly Property IsHeaderElement As Boolean
        Friend ReadOnly Property IsFooterElement As Boolean
        Friend ReadOnly Property IsFirstPageOnlyElement As Boolean
        Friend ReadOnly Property Width As Double?
        Friend ReadOnly Property KeepTogether As Boolean
    End Class

    ''' <summary>Row style: the least height of the row and whether it is a heading row (bold text).</summary>
    <Serializable>
    Friend Class ElementRowStyle
        Inherits ElementStyle

        Friend Sub New(id As String, height As Double?, isHeading As Boolean)
            MyBase.New(id)
            Me.Height = height
            Me.IsHeading = isHeading
        End Sub

        Friend ReadOnly Property Height As Double?
        Friend ReadOnly Property IsHeading As Boolean
    End Class

    ''' <summary>Column style: the column width in points; columns without one share what the others leave.</summary>
    <Serializable>
    Friend Class ElementColumnStyle
        Inherits ElementStyle

        Friend Sub New(id As String, width As Double?)
            MyBase.New(id)
            Me.Width = width
        End Sub

        Friend ReadOnly Property Width As Double?
    End Class

    ''' <summary>
    ''' Page style: orientation and margins on Letter paper, plus the heights kept free above and below the body for
    ''' page headers and footers (measured from the header and footer tables when not given).
    ''' </summary>
    <Serializable>
    Friend Class ElementPageStyle
        Inherits ElementStyle
        Implements IElementPageStyle

        Friend Sub New(id As String, landscape As Boolean, margin As ElementThickness, headerHeight As Double?, footerHeight As Double?)
            MyBase.New(id)
            Me.Landscape = landscape
            Me.Margin = If(margin, New ElementThickness(0))
            Me.HeaderHeight = headerHeight
            Me.FooterHeight = footerHeight
        End Sub

        Friend ReadOnly Property Landscape As Boolean
        Friend ReadOnly Property Margin As ElementThickness
        Friend ReadOnly Property HeaderHeight As Double?
        Friend ReadOnly Property FooterHeight As Double?

        ''' <summary>Letter is 612 x 792 points; landscape swaps the sides.</summary>
        Friend Function PageSize() As Rectangle
            Dim size As Rectangle = iTextSharp.text.PageSize.LETTER
            Return If(Landscape, New Rectangle(size.Height, size.Width), New Rectangle(size.Width, size.Height))
        End Function

        Public ReadOnly Property ClientAreaWidth As Double Implements IElementPageStyle.ClientAreaWidth
            Get
                Return PageSize().Width - Margin.Left - Margin.Right
            End Get
        End Property
    End Class

End Namespace
