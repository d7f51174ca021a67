' Builds and registers the paragraph, row, table and column styles that the table and row helpers
' use. CreateSectionStyle derives font sizes, margins and row heights from optional inputs and
' packs the styles into a FlowDocumentSectionStyle. CreateTertiaryColumnStyle splits the current
' page's client-area width across left, middle and right columns. The Create methods only build
' styles. The matching Add methods build the styles, register them with the document through the
' Add overloads, and return Nothing when the document is Nothing.
Imports PdfSharp.Wrapper

Public Module FlowDocumentExtensions

    <System.Runtime.CompilerServices.Extension()>
    Public Function AddSectionStyle(ByVal flowDocument As IFlowDocument,
                                    Optional ByVal ClientAreaWidth As Double? = Nothing,
                                    Optional ByVal IsHeaderElement As Boolean = False,
                                    Optional ByVal IsFooterElement As Boolean = False,
                                    Optional ByVal IsFirstPageOnlyElement As Boolean = False,
                                    Optional ByVal DataRowHeight As Double? = Nothing,
                                    Optional ByVal DataHeadingRowHeight As Double? = Nothing,
                                    Optional ByVal DataFontSize As Double? = Nothing,
                                    Optional ByVal HeadingFontSize As Double? = Nothing) As FlowDocumentSectionStyle

        ' Creation and registration happen together here; CreateSectionStyle alone returns styles
        ' the document has not been given.
        If flowDocument IsNot Nothing Then
            Dim style As FlowDocumentSectionStyle = CreateSectionStyle(flowDocument, ClientAreaWidth, IsHeaderElement, IsFooterElement, IsFirstPageOnlyElement, DataRowHeight, DataHeadingRowHeight, DataFontSize, HeadingFontSize)
            Add(flowDocument, style)

            Return style
        End If

        Return Nothing

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function CreateSectionStyle(ByVal flowDocument As IFlowDocument,
                                       Optional ByVal ClientAreaWidth As Double? = Nothing,
                                       Optional ByVal IsHeaderElement As Boolean = False,
                                       Optional ByVal IsFooterElement As Boolean = False,
                                       Optional ByVal IsFirstPageOnlyElement As Boolean = False,
                                       Optional ByVal DataRowHeight As Double? = Nothing,
                                       Optional ByVal DataHeadingRowHeight As Double? = Nothing,
                                       Optional ByVal DataFontSize As Double? = Nothing,
                                       Optional ByVal HeadingFontSize As Double? = Nothing) As FlowDocumentSectionStyle

        'margin thickness should be relative to font size (increases linearly as font-size increases exponentially)
        Dim HeadingDefaultFontSize As Double = If(HeadingFontSize > 0.0, HeadingFontSize, 12.0)
        ' A Nothing or non-positive size makes the If fall back to the default, which is 12 for
        ' headings and 10 for data. The margin is a quarter of the font size, so the defaults give
        ' 3 for headings and 2.5 for data.
        Dim HeadingMargin As New ElementThickness(0.25 * HeadingDefaultFontSize)
        Dim DataDefaultFontSize As Double = If(DataFontSize > 0.0, DataFontSize, 10.0)
        Dim DataMargin As New ElementThickness(0.25 * DataDefaultFontSize)

        'make sure default cell height is at least font size plus room for borders
        Dim DataDefaultRowHeight As Double = If(DataRowHeight > 0.0, DataRowHeight, Math.Max((DataDefaultFontSize * 1.25), 14.4))
        ' Both row heights fall back to 1.25 times their font size, with a floor of 14.4. With the
        ' defaults, the data height 10 * 1.25 = 12.5 rises to 14.4, and the heading height 12 *
        ' 1.25 = 15 is kept. An explicit positive height is used unchanged, even below 14.4.
        Dim DataHeadingDefaultRowHeight As Double = If(DataHeadingRowHeight > 0.0, DataHeadingRowHeight, Math.Max((HeadingDefaultFontSize * 1.25), 14.4))

        ' The table style is anchored Middle and carries the header, footer and first-page-only
        ' flags plus the optional client-area width. The heading row style differs from the data
        ' row style in its height and in the True flag passed to CreateRowStyle.
        Dim SectionStyle As New FlowDocumentSectionStyle With {
            .Table = flowDocument.CreateTableStyle(ElementAnchor.Middle, IsHeaderElement, IsFooterElement, IsFirstPageOnlyElement, ClientAreaWidth, False),
            .Row = flowDocument.CreateRowStyle(DataDefaultRowHeight, False),
            .RowHeading = flowDocument.CreateRowStyle(DataHeadingDefaultRowHeight, True)
        }
        ' Heading rows get a light grey background; AddSectionHeadingRow uses this row style.
        SectionStyle.RowHeading.BackgroundColor = Drawing.Color.FromArgb(240, 240, 240)
        ' HeadingAnchor and ColumnAnchor both use the MiddleLeft, MiddleCenter and MiddleRight
        ' anchors, with the heading and data font sizes respectively. AddPageHeaderCells mixes the
        ' two groups, and AddSectionHeadingRow uses the left heading style.
        SectionStyle.HeadingAnchor = New TertiaryElementStyle With {
            .Left = flowDocument.CreateParagraphStyle(ElementAnchor.MiddleLeft, False, False, False, Nothing, HeadingDefaultFontSize, ElementFontStyle.Regular, Nothing, HeadingMargin),
            .Middle = flowDocument.CreateParagraphStyle(ElementAnchor.MiddleCenter, False, False, False, Nothing, HeadingDefaultFontSize, ElementFontStyle.Regular, Nothing, HeadingMargin),
            .Right = flowDocument.CreateParagraphStyle(ElementAnchor.MiddleRight, False, False, False, Nothing, HeadingDefaultFontSize, ElementFontStyle.Regular, Nothing, HeadingMargin)
        }
        SectionStyle.ColumnAnchor = New TertiaryElementStyle With {
            .Left = flowDocument.CreateParagraphStyle(ElementAnchor.MiddleLeft, False, False, False, Nothing, DataDefaultFontSize, ElementFontStyle.Regular, Nothing, DataMargin),
            .Middle = flowDocument.CreateParagraphStyle(ElementAnchor.MiddleCenter, False, False, False, Nothing, DataDefaultFontSize, ElementFontStyle.Regular, Nothing, DataMargin),
            .Right = flowDocument.CreateParagraphStyle(ElementAnchor.MiddleRight, False, False, False, Nothing, DataDefaultFontSize, ElementFontStyle.Regular, Nothing, DataMargin)
        }
        ' DataAnchor uses the plain Left, Middle and Right anchors with the data font. The
        ' label/value helpers put labels in Right and values in Left.
        SectionStyle.DataAnchor = New TertiaryElementStyle With {
            .Left = flowDocument.CreateParagraphStyle(ElementAnchor.Left, False, False, False, Nothing, DataDefaultFontSize, ElementFontStyle.Regular, Nothing, DataMargin),
            .Middle = flowDocument.CreateParagraphStyle(ElementAnchor.Middle, False, False, False, Nothing, DataDefaultFontSize, ElementFontStyle.Regular, Nothing, DataMargin),
            .Right = flowDocument.CreateParagraphStyle(ElementAnchor.Right, False, False, False, Nothing, DataDefaultFontSize, ElementFontStyle.Regular, Nothing, DataMargin)
        }
        ' SymbolStyle repeats DataAnchor's anchors, size and margin but sets the WingDings font
        ' family.
        SectionStyle.SymbolStyle = New TertiaryElementStyle With {
            .Left = flowDocument.CreateParagraphStyle(ElementAnchor.Left, False, False, False, "WingDings", DataDefaultFontSize, ElementFontStyle.Regular, Nothing, DataMargin),
            .Middle = flowDocument.CreateParagraphStyle(ElementAnchor.Middle, False, False, False, "WingDings", DataDefaultFontSize, ElementFontStyle.Regular, Nothing, DataMargin),
            .Right = flowDocument.CreateParagraphStyle(ElementAnchor.Right, False, False, False, "WingDings", DataDefaultFontSize, ElementFontStyle.Regular, Nothing, DataMargin)
        }

        Return SectionStyle

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function AddTertiaryColumnStyle(ByVal flowDocument As IFlowDocument,
                                           Optional ByVal LeftWidth As Double? = Nothing,
                                           Optional ByVal MiddleWidth As Double? = Nothing,
                                           Optional ByVal RightWidth As Double? = Nothing,
                                           Optional ByVal SideWidth As Double? = Nothing) As TertiaryElementStyle

        ' When there is no document, nothing is built and Nothing is returned.
        If flowDocument IsNot Nothing Then
            Dim style As TertiaryElementStyle = CreateTertiaryColumnStyle(flowDocument, LeftWidth, MiddleWidth, RightWidth, SideWidth)
            Add(flowDocument, style)

            Return style
        End If

        Return Nothing

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Function CreateTertiaryColumnStyle(ByVal flowDocument As IFlowDocument,
                                              Optional ByVal LeftWidth As Double? = Nothing,
                                              Optional ByVal MiddleWidth As Double? = Nothing,
                                              Optional ByVal RightWidth As Double? = Nothing,
                                              Optional ByVal SideWidth As Double? = Nothing) As TertiaryElementStyle

        If flowDocument IsNot Nothing Then
            ' All default widths are fractions of the current page style's client-area width,
            ' which is read once here.
            Dim CurrentPageStyle As IElementPageStyle = flowDocument.CurrentPageStyle
            Dim PageWidth As Double = CurrentPageStyle.ClientAreaWidth

            'widths for each column position - defaults to sharing page width equally - none of the values may be zero or negative
            Dim FinalLeftWidth As Double? = If(LeftWidth, SideWidth)
            Dim FinalMiddleWidth As Double? = MiddleWidth
            Dim FinalRightWidth As Double? = If(RightWidth, SideWidth)

            ' In a nullable comparison, a Nothing width makes the test Nothing, which is read as
            ' false, so Nothing, zero and negative widths all become Nothing. SideWidth fills in
            ' for Left or Right only when those are Nothing, not when they are non-positive.
            FinalLeftWidth = If(FinalLeftWidth > 0.0, FinalLeftWidth, Nothing)
            FinalMiddleWidth = If(FinalMiddleWidth > 0.0, FinalMiddleWidth, Nothing)
            FinalRightWidth = If(FinalRightWidth > 0.0, FinalRightWidth, Nothing)

            'default to all columns having equal width
            If FinalLeftWidth Is Nothing AndAlso
               FinalMiddleWidth Is Nothing AndAlso
               FinalRightWidth Is Nothing Then

                ' Example: a client width of 540 gives three columns of 180 each.
                FinalLeftWidth = PageWidth / 3.0
                FinalMiddleWidth = PageWidth / 3.0
                FinalRightWidth = PageWidth / 3.0
            End If

            'determine any missing column widths based on available space
            '1. If left width set, assume we don't want a side column unless right is set, in which case set it to what is left
            '2. If right width set, assume we don't want a side column unless left is set, in which case set it to what is left
            '3. If left and right are not set, assume we don't want a side column
            '4. If middle is set, assume we are only adding one each of left and right side columns; so set the value of each
            '   column to half of what is left
            '5. If middle is not set, set it to what is left

            If (FinalLeftWidth Is Nothing OrElse FinalMiddleWidth Is Nothing OrElse FinalRightWidth Is Nothing) Then
                ' Worked cases with a client width of 540: Left 100 and Right 100 give Middle 340.
                ' Left 100 and Middle 300 give Right 140. Left 100 alone gives Middle and Right
                ' 220 each.
                If FinalLeftWidth IsNot Nothing Then
                    If FinalRightWidth IsNot Nothing Then
                        FinalMiddleWidth = PageWidth - FinalLeftWidth - FinalRightWidth
                    ElseIf FinalMiddleWidth IsNot Nothing Then
                        FinalRightWidth = PageWidth - FinalLeftWidth - FinalMiddleWidth
                    Else
                        FinalMiddleWidth = (PageWidth - FinalLeftWidth) / 2.0
                        FinalRightWidth = (PageWidth - FinalLeftWidth) / 2.0
                    End If
                ElseIf FinalRightWidth IsNot Nothing Then
                    ' Right 100 and Middle 300 give Left 140. Right 100 alone gives Left and
                    ' Middle 220 each.
                    If FinalMiddleWidth IsNot Nothing Then
                        FinalLeftWidth = PageWidth - FinalRightWidth - FinalMiddleWidth
                    Else
                        FinalMiddleWidth = (PageWidth - FinalRightWidth) / 2.0
                        FinalLeftWidth = (PageWidth - FinalRightWidth) / 2.0
                    End If
                ElseIf FinalMiddleWidth IsNot Nothing Then
                    ' Middle 300 alone gives Left and Right 120 each.
                    FinalLeftWidth = (PageWidth - FinalMiddleWidth) / 2.0
                    FinalRightWidth = (PageWidth - FinalMiddleWidth) / 2.0
                End If
            End If

            ' When all three widths were given, they are used as they are, with no comparison
            ' against the page width.
            Return New TertiaryElementStyle With {
                .Left = flowDocument.CreateColumnStyle(FinalLeftWidth),
                .Middle = flowDocument.CreateColumnStyle(FinalMiddleWidth),
                .Right = flowDocument.CreateColumnStyle(FinalRightWidth)
            }

        Else
            ' Without a document, each column style is requested with no width.
            Return New TertiaryElementStyle With {
                .Left = flowDocument.CreateColumnStyle(Nothing),
                .Middle = flowDocument.CreateColumnStyle(Nothing),
                .Right = flowDocument.CreateColumnStyle(Nothing)
            }
        End If

    End Function

    <System.Runtime.CompilerServices.Extension()>
    Public Sub Add(ByVal flowDocument As IFlowDocument,
                   ByVal styles As FlowDocumentSectionStyle)

        ' Registers the table, row and heading row styles, then the three styles in each of the
        ' four groups, fifteen styles in all. A Nothing document or style set registers nothing.
        If flowDocument IsNot Nothing AndAlso styles IsNot Nothing Then
            flowDocument.Add(styles.Table)
            flowDocument.Add(styles.Row)
            flowDocument.Add(styles.RowHeading)

            Add(flowDocument, styles.HeadingAnchor)
            Add(flowDocument, styles.ColumnAnchor)
            Add(flowDocument, styles.DataAnchor)
            Add(flowDocument, styles.SymbolStyle)
        End If

    End Sub

    <System.Runtime.CompilerServices.Extension()>
    Public Sub Add(ByVal flowDocument As IFlowDocument,
                   ByVal styles As TertiaryElementStyle)

        ' Members are registered in Left, Middle, Right order. This serves both the section style
        ' groups and the column styles from CreateTertiaryColumnStyle.
        If flowDocument IsNot Nothing AndAlso styles IsNot Nothing Then
            flowDocument.Add(styles.Left)
            flowDocument.Add(styles.Middle)
            flowDocument.Add(styles.Right)
        End If

    End Sub

End Module
