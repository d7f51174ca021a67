' Extension methods that add a row to an element table and fill it through the matching
' ElementTableRowExtensions helper, or add the column pairs that label/value rows need. Each row
' method takes its row style from a FlowDocumentSectionStyle built by CreateSectionStyle: data
' rows use Row and section headings use RowHeading. Add columns first, for example with
' AddLabelValuePairsColumns, because the row methods check ColumnCount before adding anything.
' When a check fails, the method returns Nothing and the table is left unchanged.
Imports PdfSharp.Wrapper

Public Module ElementTableExtensions

    <System.Runtime.CompilerServices.Extension>
    Public Function AddPageHeaderRow(ByVal Table As IElementTable,
                                     ByVal SectionStyle As FlowDocumentSectionStyle,
                                     ByVal LeftValue As String,
                                     ByVal MiddleValue As String,
                                     ByVal RightValue As String) As ElementTableRow

        ' Header rows need exactly three columns. A table with any other count gets no row, and
        ' the caller receives Nothing. SectionStyle must not be Nothing because its Row ID is read
        ' here.
        If Table IsNot Nothing AndAlso Table.ColumnCount = 3 Then
            Dim TableRow As ElementTableRow = Table.AddRow(SectionStyle.Row.ID)

            ElementTableRowExtensions.AddPageHeaderCells(TableRow, SectionStyle, LeftValue, MiddleValue, RightValue)

            Return TableRow
        Else
            Return Nothing
        End If

    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function AddPageFooterWithCenteredPageNumberRow(ByVal Table As IElementTable,
                                                 ByVal SectionStyle As FlowDocumentSectionStyle,
                                                 ByVal LeftValue As String,
                                                 ByVal RightValue As String) As ElementTableRow

        ' The same three-column rule applies as for the header. The middle cell holds a
        ' page-number paragraph instead of caller text.
        If Table IsNot Nothing AndAlso Table.ColumnCount = 3 Then
            Dim TableRow As ElementTableRow = Table.AddRow(SectionStyle.Row.ID)

            ElementTableRowExtensions.AddPageFooterWithCenteredPageNumberCells(TableRow, SectionStyle, LeftValue, RightValue)

            Return TableRow
        Else
            Return Nothing
        End If

    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Sub AddLabelValuePairsColumns(ByVal Table As IElementTable,
                                         ByVal ColumnStyle As TertiaryElementStyle,
                                         Optional ByVal RepeatCount As Integer? = Nothing)

        ' The tertiary style's Right member becomes the label column style and its Left member the
        ' value column style. A Nothing style adds no columns.
        If ColumnStyle IsNot Nothing Then
            Table.AddLabelValuePairsColumns(ColumnStyle.Right.ID, ColumnStyle.Left.ID, RepeatCount)
        End If

    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Sub AddLabelValuePairsColumns(ByVal Table As IElementTable,
                                         ByVal LabelStyleID As String,
                                         ByVal ValueStyleID As String,
                                         Optional ByVal RepeatCount As Integer? = Nothing)

        If Table IsNot Nothing Then
            ' A Nothing RepeatCount makes the comparison Nothing, which If treats as false, so a
            ' missing, zero or negative count gives one pair. Example: RepeatCount 3 adds six
            ' columns in the order label, value, label, value, label, value.
            Dim RepeatTotal As Integer = If(RepeatCount > 0, RepeatCount, 1)

            For x As Integer = 1 To RepeatTotal
                'columns from left to right: label (right justified), value (left justified)
                'labels are right justified (text ends at the same horizontal position for each label)
                Table.AddColumn(LabelStyleID)
                'values are left justified (text starts at the same horizontal position for each value)
                Table.AddColumn(ValueStyleID)
            Next
        End If

    End Sub

    <System.Runtime.CompilerServices.Extension>
    Public Function AddLabelValuePairRow(ByVal Table As IElementTable,
                                         ByVal SectionStyle As FlowDocumentSectionStyle,
                                         ByVal LabelString As String,
                                         ByVal ValueString As String,
                                         Optional ByVal ValueColumnSpan As Integer? = Nothing) As ElementTableRow

        ' At least two columns are needed for one label and one value. Any extra columns remain
        ' free for ValueColumnSpan or further pairs.
        If Table IsNot Nothing AndAlso Table.ColumnCount >= 2 Then
            Dim TableRow As ElementTableRow = Table.AddRow(SectionStyle.Row.ID)

            ElementTableRowExtensions.AddLabelValuePair(TableRow, SectionStyle, LabelString, ValueString, ValueColumnSpan)

            Return TableRow
        Else
            Return Nothing
        End If

    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function AddLabelValuePairsRow(ByVal Table As IElementTable,
                                          ByVal SectionStyle As FlowDocumentSectionStyle,
                                          ByVal ParamArray Pairs() As String) As ElementTableRow

        ' The check covers a single pair. Pairs decides how many cells the row gets, two for each
        ' label.
        If Table IsNot Nothing AndAlso Table.ColumnCount >= 2 Then
            Dim TableRow As ElementTableRow = Table.AddRow(SectionStyle.Row.ID)

            ElementTableRowExtensions.AddLabelValuePairs(TableRow, SectionStyle, Pairs)

            Return TableRow
        Else
            Return Nothing
        End If

    End Function

    <System.Runtime.CompilerServices.Extension>
    Public Function AddSectionHeadingRow(ByVal Table As IElementTable,
                                         ByVal SectionStyle As FlowDocumentSectionStyle,
                                         ByVal HeadingString As String) As ElementTableRow

        ' There is no column count check here. The heading cell spans Table.ColumnCount columns,
        ' so on a three-column table one cell covers all three, styled with the left heading
        ' anchor on the shaded RowHeading row.
        If Table IsNot Nothing Then
            Dim TableRow As ElementTableRow = Table.AddRow(SectionStyle.RowHeading.ID)

            TableRow.AddCell(SectionStyle.HeadingAnchor.Left.ID, HeadingString, Table.ColumnCount)

            Return TableRow
        Else
            Return Nothing
        End If

    End Function

End Module
