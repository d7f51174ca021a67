' Row-level helpers that place styled cells into one table row, used by the ElementTableExtensions
' row methods and also callable on an existing row. Cell styles come from a
' FlowDocumentSectionStyle: ColumnAnchor and HeadingAnchor for header and footer cells, DataAnchor
' for label/value cells.
Imports PdfSharp.Wrapper

Public Module ElementTableRowExtensions

    <System.Runtime.CompilerServices.Extension>
    Public Sub AddPageHeaderCells(ByVal Row As IElementTableRow,
                                  ByVal SectionStyle As FlowDocumentSectionStyle,
                                  ByVal LeftValue As String,
                                  ByVal MiddleValue As String,
                                  ByVal RightValue As String)

        ' Cells are added only to an empty row, so a second call on the same row adds nothing. The
        ' middle cell uses the heading font size, while the side cells use the data font size.
        If Row IsNot Nothing AndAlso Row.CellCount = 0 Then
            Row.AddCell(SectionStyle.ColumnAnchor.Left.ID, LeftValue)
            Row.AddCell(SectionStyle.HeadingAnchor.Middle.ID, MiddleValue)
            Row.AddCell(SectionStyle.ColumnAnchor.Right.ID, RightValue)
        End If

    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub AddPageFooterWithCenteredPageNumberCells(ByVal Row As IElementTableRow,
                                                ByVal SectionStyle As FlowDocumentSectionStyle,
                                                ByVal LeftValue As String,
                                                ByVal RightValue As String)

        If Row IsNot Nothing AndAlso Row.CellCount = 0 Then
            Row.AddCell(SectionStyle.ColumnAnchor.Left.ID, LeftValue)

            ' The middle cell is created without text so that the page-number paragraph, styled
            ' with the same middle column anchor, becomes its content.
            Dim MiddleCell As ElementTableCell = Row.AddCell(SectionStyle.ColumnAnchor.Middle.ID)
            MiddleCell.Add(PdfSharp.Wrapper.FlowDocumentExtensions.CreatePageNumberParagraph(Nothing, SectionStyle.ColumnAnchor.Middle.ID))

            Row.AddCell(SectionStyle.ColumnAnchor.Right.ID, RightValue)
        End If

    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub AddLabelValuePair(ByVal Row As IElementTableRow,
                                 ByVal SectionStyle As FlowDocumentSectionStyle,
                                 ByVal LabelString As String,
                                 ByVal ValueString As String,
                                 Optional ByVal ValueColumnSpan As Integer? = Nothing)

        If Row IsNot Nothing AndAlso SectionStyle IsNot Nothing Then
            ' Blank labels become empty. Other labels are trimmed and get a trailing colon only if
            ' they lack one. Example: " Name " gives "Name:", while "Date:" stays "Date:".
            Dim FixedLabelString As String = If(String.IsNullOrWhiteSpace(LabelString), String.Empty, If(LabelString.Trim.EndsWith(":"), LabelString.Trim, LabelString.Trim & ":"))
            Dim FixedValueString As String = If(String.IsNullOrWhiteSpace(ValueString), String.Empty, ValueString.Trim)

            'labels are right justified (text ends at the same horizontal position for each label)
            'values are left justified (text starts at the same horizontal position for each value)
            Row.AddCell(SectionStyle.DataAnchor.Right.ID, FixedLabelString)
            ' ValueColumnSpan is passed on unchanged, including Nothing. The label cell gets no
            ' span argument.
            Row.AddCell(SectionStyle.DataAnchor.Left.ID, FixedValueString, ValueColumnSpan)
        End If

    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub AddLabelValuePairs(ByVal Row As IElementTableRow,
                                  ByVal SectionStyle As FlowDocumentSectionStyle,
                                  ByVal ParamArray Pairs() As String)

        ' Pairs are read two at a time. An odd count leaves the last label with a Nothing value,
        ' which becomes an empty value cell. Example: ("A","1","B") gives the cells "A:", "1",
        ' "B:" and "". Calling with no pairs adds no cells.
        For i As Integer = 0 To Pairs.Length - 1 Step 2
            AddLabelValuePair(Row, SectionStyle, If(i < Pairs.Length, Pairs(i), Nothing), If(i + 1 < Pairs.Length, Pairs(i + 1), Nothing))
        Next

    End Sub

End Module
