' Stand-in for the PdfSharp.Wrapper flow-document library (not served): renders through iTextSharp.LGPLv2.Core.
' Written from the project's callers: a document of named styles and tables that flow down the pages.

Namespace PdfSharp.Wrapper

    Public Interface IFlowDocument
        ''' <summary>Written to the PDF as its creation date.</summary>
        Property CreatedDate As Date?
        ''' <summary>The page style last added, or Letter portrait with one-inch margins before any is added.</summary>
        ReadOnly Property CurrentPageStyle As IElementPageStyle

        Function CreatePageStyle(paperKind As ElementPaperKind, landscape As Boolean, margin As ElementThickness, Optional headerHeight As Double? = Nothing, Optional footerHeight As Double? = Nothing) As ElementStyle
        Function CreateTableStyle(anchor As ElementAnchor, isHeaderElement As Boolean, isFooterElement As Boolean, isFirstPageOnlyElement As Boolean, Optional width As Double? = Nothing, Optional keepTogether As Boolean = False) As ElementStyle
        Function CreateRowStyle(height As Double?, isHeading As Boolean) As ElementStyle
        Function CreateColumnStyle(width As Double?) As ElementStyle
        Function CreateParagraphStyle(anchor As ElementAnchor, isHeaderElement As Boolean, isFooterElement As Boolean, isFirstPageOnlyElement As Boolean, fontFamily As String, fontSize As Double?, fontStyle As ElementFontStyle, foregroundColor As Drawing.Color?, margin As ElementThickness) As ElementStyle

        ''' <summary>Registers a style so tables can use it by ID; a page style also becomes the current page style.</summary>
        Sub Add(style As ElementStyle)
        ''' <summary>Appends a table to the document (or to its page headers or footers, as its style says).</summary>
        Sub Add(table As IElementTable)
        Function AddTable(styleID As String) As ElementTable
    End Interface

    <Serializable>
    Public Class FlowDocument
        Implements IFlowDocument, IDisposable

        Private ReadOnly m_Styles As New Dictionary(Of String, ElementStyle)
        Private ReadOnly m_Tables As New List(Of ElementTable)
        Private m_PageStyle As ElementPageStyle
        Private m_NextStyleNumber As Integer

        Public Property CreatedDate As Date? Implements IFlowDocument.CreatedDate

        Public ReadOnly Property CurrentPageStyle As IElementPageStyle Implements IFlowDocument.CurrentPageStyle
            Get
                If m_PageStyle Is Nothing Then m_PageStyle = New ElementPageStyle(NewStyleID(), False, New ElementThickness(72), Nothing, Nothing)
                Return m_PageStyle
            End Get
        End Property

        Friend ReadOnly Property Tables As IList(Of ElementTable)
            Get
                Return m_Tables
            End Get
        End Property

        ''' <summary>The registered style of that ID and kind, or Nothing.</summary>
        Friend Function FindStyle(Of T As ElementStyle)(styleID As String) As T
            Dim style As ElementStyle = Nothing
            If styleID IsNot Nothing AndAlso m_Styles.TryGetValue(styleID, style) Then Return TryCast(style, T)
            Return Nothing
        End Function

        Private Function NewStyleID() As String
            m_NextStyleNumber += 1
            Return "Style" & m_NextStyleNumber
        End Function

        Public Function CreatePageStyle(paperKind As ElementPaperKind, landscape As Boolean, margin As ElementThickness, Optional headerHeight As Double? = Nothing, Optional footerHeight As Double? = Nothing) As ElementStyle Implements IFlowDocument.CreatePageStyle
            Return New ElementPageStyle(NewStyleID(), landscape, margin, headerHeight, footerHeight)
        End Function

        Public Function CreateTableStyle(anchor As ElementAnchor, isHeaderElement As Boolean, isFooterElement As Boolean, isFirstPageOnlyElement As Boolean, Optional width As Double? = Nothing, Optional keepTogether As Boolean = False) As ElementStyle Implements IFlowDocument.CreateTableStyle
            Return New ElementTableStyle(NewStyleID(), anchor, isHeaderElement, isFooterElement, isFirstPageOnlyElement, width, keepTogether)
        End Function

        Public Function CreateRowStyle(height As Double?, isHeading As Boolean) As ElementStyle Implements IFlowDocument.CreateRowStyle
            Return New ElementRowStyle(NewStyleID(), height, isHeading)
        End Function

        Public Function CreateColumnStyle(width As Double?) As ElementStyle Implements IFlowDocument.CreateColumnStyle
            Return New ElementColumnStyle(NewStyleID(), width)
        End Function

        Public Function CreateParagraphStyle(anchor As ElementAnchor, isHeaderElement As Boolean, isFooterElement As Boolean, isFirstPageOnlyElement As Boolean, fontFamily As String, fontSize As Double?, fontStyle As ElementFontStyle, foregroundColor As Drawing.Color?, margin As ElementThickness) As ElementStyle Implements IFlowDocument.CreateParagraphStyle
            Return New ElementParagraphStyle(NewStyleID(), anchor, fontFamily, fontSize, fontStyle, foregroundColor, margin)
        End Function

        Public Sub Add(style As ElementStyle) Implements IFlowDocument.Add
            m_Styles(style.ID) = style
            If TypeOf style Is ElementPageStyle Then m_PageStyle = DirectCast(style, ElementPageStyle)
        End Sub

        Public Sub Add(table As IElementTable) Implements IFlowDocument.Add
            m_Tables.Add(DirectCast(table, ElementTable))
        End Sub

        Public Function AddTable(styleID As String) As ElementTable Implements IFlowDocument.AddTable
            Dim table As ElementTable = FlowDocumentExtensions.CreateTable(Me, styleID)
            Add(table)
            Return table
        End Function

        ''' <summary>Drops the document's styles and tables.</summary>
        Public Sub Dispose() Implements IDisposable.Dispose
            m_Styles.Clear()
            m_Tables.Clear()
            m_PageStyle = Nothing
        End Sub
    End Class

    Public Module FlowDocumentExtensions

        ''' <summary>A table that belongs to no document until it is added to one or nested in a cell.</summary>
        <System.Runtime.CompilerServices.Extension>
        Public Function CreateTable(flowDocument As IFlowDocument, styleID As String) As ElementTable
            Return New ElementTable(styleID)
        End Function

        ''' <summary>A paragraph that prints "Page n" with the number of the page it lands on.</summary>
        <System.Runtime.CompilerServices.Extension>
        Public Function CreatePageNumberParagraph(flowDocument As IFlowDocument, styleID As String) As ElementParagraph
            Return New ElementParagraph(styleID, Nothing, True)
        End Function

    End Module

End Namespace
