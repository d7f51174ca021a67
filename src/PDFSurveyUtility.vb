' Writes survey questions and their recorded answers into a flow document as a three-column table.
' AddAssessmentQuestionsTable builds the table and its heading. It then walks the questions and
' calls the row builders for each one: a numbered question row, then a free-form answer row, or
' one check-box or radio-button row per answer option. The Yes/No helpers share a single private
' builder, which differs only in the symbol it draws.
Imports PdfSharp.Wrapper

Public Class PDFSurveyUtility
	Public Shared Sub AddAssessmentQuestionsTable(ByVal flowDocument As IFlowDocument, _
												  ByVal SectionStyle As FlowDocumentSectionStyle, _
												  ByVal ColumnStyle As TertiaryElementStyle, _
												  ByVal HeadingText As String, _
												  ByVal Questions As IEnumerable(Of AssessmentQuestion), _
												  ByVal Answers As IEnumerable(Of AssessmentAnswer))

		If flowDocument Is Nothing Then
			Exit Sub
		End If

		'Create the table
		Dim table As ElementTable

		' Only flowDocument is checked for Nothing, so callers must pass non-null SectionStyle and
		' ColumnStyle.
		table = flowDocument.CreateTable(SectionStyle.Table.ID)

		'Add 3 columns
		table.AddColumn(ColumnStyle.Left.ID)
		' Choice rows fill three cells in order: the symbol, the answer text, then the free-form
		' text.
		table.AddColumn(ColumnStyle.Middle.ID)
		table.AddColumn(ColumnStyle.Right.ID)

		table.AddSectionHeadingRow(SectionStyle, HeadingText)

		' Replacing Nothing with an empty list lets the Distinct call and the filter searches
		' below run without a null check.
		If Answers Is Nothing Then Answers = New List(Of AssessmentAnswer)
		Dim AnsweredQuestionIDs As List(Of Integer) = Answers.Select(Function(a) a.AssessmentQuestionID).Distinct.ToList

		If Not Questions Is Nothing Then
			Dim Counter As Integer = 1

			For Each question In Questions

				Dim ID As Integer = question.ID

				' An inactive question is still printed when a recorded answer refers to its ID.
				If question.IsActive OrElse AnsweredQuestionIDs.Contains(ID) Then

					' Counter only advances for printed questions, so skipped inactive questions
					' leave no gap. For example, questions active, inactive-unanswered and active
					' are numbered 1 and 2.
					AddQuestionRow(table, SectionStyle, ColumnStyle, String.Concat(Counter.ToString, ". ", question.QuestionText))

					If question.QuestionTypeID = QuestionTypeEnum.FreeForm_Text Then
						Dim FreeFormFilter As New AssessmentAnswerFilter
						FreeFormFilter.AssessmentQuestionIDs = {ID}

						Dim FreeFormAnswer As AssessmentAnswer = FreeFormFilter.Search(Answers).FirstOrDefault
						' The row is added even when no answer is found, with Nothing as its text.
						Dim FreeFormText As String = If(FreeFormAnswer Is Nothing, Nothing, FreeFormAnswer.FreeFormAnswerText)


						AddFreeFormRow(table, SectionStyle, ColumnStyle, FreeFormText)
					Else
						' If a question has no answer options, only its question row appears.
						Dim QuestionAnswers As List(Of AssessmentQuestionAnswer) = If(question.AssessmentQuestionAnswers Is Nothing, New List(Of AssessmentQuestionAnswer), question.AssessmentQuestionAnswers)

						For Each answer In QuestionAnswers

							Dim AnswerID As Integer = answer.ID

							Dim filter As New AssessmentAnswerFilter
							filter.AssessmentQuestionIDs = {ID}
							filter.AssessmentQuestionAnswerIDs = {AnswerID}

							Dim assessmentAnswer As AssessmentAnswer = filter.Search(Answers).FirstOrDefault

							Dim answerText As String = answer.AnswerText()
							Dim freeformtext As String = If(assessmentAnswer Is Nothing, Nothing, assessmentAnswer.FreeFormAnswerText)

							' An option is marked only when the filter finds a record matching
							' both the question ID and this option's ID. That record's free-form
							' text fills the third cell.
							Dim isSelected As Boolean = If(assessmentAnswer Is Nothing, False, True)

							' Questions that are not Multiple_Select are drawn with radio buttons.
							If question.QuestionTypeID = QuestionTypeEnum.Multiple_Select Then
								AddMultipleSelectRow(table, SectionStyle, ColumnStyle, isSelected, answerText, freeformtext)
							Else
								AddMultipleChoiceRow(table, SectionStyle, ColumnStyle, isSelected, answerText, freeformtext)
							End If

						Next

					End If
					Counter += 1
				End If
			Next
		End If

		' The table is added only after every row is built. If Questions is Nothing, it holds only
		' the heading row.
		flowDocument.Add(table)

	End Sub

	Public Shared Sub AddQuestionRow(ByVal table As IElementTable, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal QuestionText As String)

		If table Is Nothing Then
			Exit Sub
		End If

		Dim row As ElementTableRow

		row = table.AddRow(SectionStyle.Row.ID)


		row.AddCell(SectionStyle.DataAnchor.Left.ID, QuestionText, table.ColumnCount)

	End Sub

	Public Shared Sub AddFreeFormRow(ByVal table As IElementTable, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal FreeFormText As String)

		If table Is Nothing Then
			Exit Sub
		End If

		Dim row As ElementTableRow

		row = table.AddRow(SectionStyle.Row.ID)

		row.AddCell(SectionStyle.DataAnchor.Left.ID, FreeFormText, table.ColumnCount)
	End Sub

	Public Shared Sub AddMultipleChoiceRow(ByVal table As IElementTable, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal IsSelected As Boolean, ByVal AnswerText As String, ByVal FreeFormText As String)

		If table Is Nothing Then
			Exit Sub
		End If

		Dim row As ElementTableRow

		row = table.AddRow(SectionStyle.Row.ID)

		Dim SymbolCell As ElementTableCell = row.AddCell(SectionStyle.SymbolStyle.Middle.ID)
		SymbolCell.AddRadioButton(SectionStyle.SymbolStyle.Middle.ID, IsSelected)

		row.AddCell(SectionStyle.DataAnchor.Left.ID, AnswerText)
		row.AddCell(SectionStyle.DataAnchor.Left.ID, FreeFormText)


	End Sub

	Public Shared Sub AddMultipleSelectRow(ByVal table As IElementTable, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal IsSelected As Boolean, ByVal AnswerText As String, ByVal FreeFormText As String)

		If table Is Nothing Then
			Exit Sub
		End If

		Dim row As ElementTableRow

		row = table.AddRow(SectionStyle.Row.ID)

		Dim SymbolCell As ElementTableCell = row.AddCell(SectionStyle.SymbolStyle.Middle.ID)
		SymbolCell.AddCheckBox(SectionStyle.SymbolStyle.Middle.ID, IsSelected)

		row.AddCell(SectionStyle.DataAnchor.Left.ID, AnswerText)
		row.AddCell(SectionStyle.DataAnchor.Left.ID, FreeFormText)


	End Sub

	''' <summary>
	''' Adds one row of two check boxes, Yes then No, each mark right-aligned in its label column
	''' with the word after it. Value True checks Yes, False checks No and Nothing leaves both empty.
	''' </summary>
	Public Shared Sub AddYesNoCheckBoxRow(ByVal table As IElementTable, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal Value As Boolean?)
		AddYesNoRow(table, SectionStyle, Value, False)
	End Sub

	''' <summary>
	''' Same as AddYesNoCheckBoxRow with radio buttons.
	''' </summary>
	Public Shared Sub AddYesNoRadioButtonRow(ByVal table As IElementTable, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal ColumnStyle As TertiaryElementStyle, ByVal Value As Boolean?)
		AddYesNoRow(table, SectionStyle, Value, True)
	End Sub

	''' <summary>
	''' Both public Yes/No variants route here. Their ColumnStyle argument is not passed on.
	''' </summary>
	Private Shared Sub AddYesNoRow(ByVal table As IElementTable, ByVal SectionStyle As FlowDocumentSectionStyle, ByVal Value As Boolean?, ByVal IsRadioButton As Boolean)

		If table Is Nothing Then
			Exit Sub
		End If

		Dim row As ElementTableRow = table.AddRow(SectionStyle.Row.ID)

		' The array order puts Yes before No. Each pass adds a symbol cell and a label cell,
		' giving four cells per row.
		For Each answer In {True, False}
			Dim SymbolCell As ElementTableCell = row.AddCell(SectionStyle.SymbolStyle.Right.ID)
			' With Value False, the Yes pass gives False and the No pass gives True. With Nothing,
			' both give False.
			Dim IsSelected As Boolean = Value.HasValue AndAlso Value.Value = answer
			If IsRadioButton Then SymbolCell.AddRadioButton(SectionStyle.SymbolStyle.Right.ID, IsSelected) Else SymbolCell.AddCheckBox(SectionStyle.SymbolStyle.Right.ID, IsSelected)
			row.AddCell(SectionStyle.DataAnchor.Left.ID, If(answer, "Yes", "No"))
		Next

	End Sub
End Class
