Imports System.Runtime.Serialization

<DataContract(IsReference:=False)> Public Class CommentThread
	Inherits ModelBase

	Public ReadOnly Property Comments As IList(Of Comment)
		Get
			m_RawComments = RawComments
			Return m_Comments
		End Get
	End Property

	''' <summary>
	''' Do NOT edit the RawComments collection directly!  Use the data read only RawComments property to access the RawComments edited by this CommentThread
	''' RawComments VS Comments
	''' 1) Only RawComments are around for editing.
	''' 2) The ReadOnly Comments property should be used for data binding.
	''' 3) RawComments represents all active, inactive and historical comments sent back from the database.
	''' </summary>
	Public ReadOnly Property RawComments As IList(Of Comment)
		Get
			If m_RawComments Is Nothing Then
				ReloadComments()
			End If
			Return m_RawComments
		End Get
	End Property
	Private m_RawComments As IList(Of Comment)

	Public ReadOnly Property DisplayComment As String
		Get
			Dim CommentText As String = Nothing

			If Comments.Count > 0 Then
				CommentText = m_Comments(0).GetPlainTextFromFlowDocument(m_Comments(0).Content)

				If CommentText.Length > 100 Then
					CommentText = Left(CommentText, 100) & "..."
				End If
			End If
			Return CommentText
		End Get
	End Property

	Public Function AddOrUpdateCommentThread() As Integer
		Dim commonDS As ICommonDataService = DataServicesFactory.GetCommonDataservice()
		Dim id As Integer = commonDS.AddOrUpdateCommentThread(Me)

		If id <> 0 Then
			Me.ID = id

			If Me.m_RawComments IsNot Nothing Then
				For Each c In Me.m_RawComments
					c.CommentThreadID = id
				Next
			End If
		End If
		Return id
	End Function

	''' <summary>
	''' Reload all of our comments from the database.
	''' </summary>
	Public Sub ReloadComments()
		m_RawComments = GetComments()
		PopulateCommentsFromRawComments()
	End Sub

	''' <summary>
	''' Add or Update our current RawComments.
	''' </summary>
	''' <param name="comments">Comments to be added or updated in the database.  This collection overrides any collection of comments cached in our CommentThread object.</param>
	''' <param name="reloadCommentsAfterSave">Should we reload comments after saving?  TRUE = yes.  FALSE = No (default value).
	''' If this value is FALSE, any comments collection cached in the database is used to set all objects new state - updating IDs, TrackingIDs...</param>
	Public Function AddOrUpdateComments(comments As List(Of Comment), Optional reloadCommentsAfterSave As Boolean = False) As Boolean
		Dim commentids As List(Of Integer) = Nothing
		Dim commenttrackingids As List(Of String) = Nothing
		Dim added As Boolean

		Dim commonDS As ICommonDataService = DataServicesFactory.GetCommonDataservice()
		added = commonDS.AddOrUpdateComments(Me.ID, comments, commentids, commenttrackingids)

		If added = True Then
			' If ASKED to Get Comments, go to the database to retrieve all of our comments.
			If reloadCommentsAfterSave = True Then
				ReloadComments()
			Else
				' Else, update our passed comments from the entry comments collection using the following assumptions.
				' a) If the comments entry collection passed is null, assume the whole entry collection is marked for deletion.
				' b) Else, the passed comments collection is already marked with appropriate states for a save into the database.
				' c) Therefor our assignments here are what reflects our post Update new state.

				If comments IsNot Nothing Then
					For cinx As Integer = 0 To comments.Count - 1
						comments(cinx).CommentThreadID = Me.ID
						comments(cinx).ID = commentids(cinx)
						comments(cinx).CommentTrackingID = commenttrackingids(cinx)
					Next
				End If
			End If
		End If
		Return added
	End Function

	Private Function GetComments() As IList(Of Comment)
		Dim comments As IList(Of Comment) = Nothing

		If Me.ID <> 0 Then
			Dim commonDS As ICommonDataService = DataServicesFactory.GetCommonDataservice()
			comments = commonDS.GetComments(Me.ID)
		End If
		Return comments
	End Function


	Private Sub PopulateCommentsFromRawComments()
		If m_RawComments IsNot Nothing Then
			If m_RawComments.Count > 0 Then
				m_Comments = (From _C In m_RawComments
											Where _C.IsActive = True
											Order By _C.CommentDate Descending
											Group By CommentTrackingID = _C.CommentTrackingID
												Into CommentsByTrackingID = Group).SelectMany(Function(c) c.CommentsByTrackingID.Take(1)).OrderByDescending(Function(c) c.CommentDate).ToList()
			Else
				m_Comments = New List(Of Comment)
			End If
		Else
			m_RawComments = New List(Of Comment)
			m_Comments = New List(Of Comment)
		End If
	End Sub

	Private m_Comments As IList(Of Comment)
End Class
