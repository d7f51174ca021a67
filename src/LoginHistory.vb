' Records one login attempt: a nullable user ID, the user name, whether the attempt succeeded, the
' source IP address and the last navigation page. The page is kept both as an ID and as a NavPage
' object.
Imports System.Runtime.Serialization

<Serializable>
Partial Public Class LoginHistory
	Inherits ModelBase

	Private _AppUserID As Integer?
	<DataMember()> _
	Public Property AppUserID As Integer?
		Get
			Return Me._AppUserID
		End Get
		Set(value As Integer?)
			Me._AppUserID = value
		End Set
	End Property

	Private _UserName As String
	<DataMember()>
	Public Property UserName As String
		Get
			Return Me._UserName
		End Get
		Set(value As String)
			Me._UserName = value
		End Set
	End Property

	Private _IsSuccessful As Boolean
	<DataMember()> _
	Public Property IsSuccessful As Boolean
		Get
			Return Me._IsSuccessful
		End Get
		Set(value As Boolean)
			Me._IsSuccessful = value
		End Set
	End Property

	Private _LastAccessedNavPageID As Integer
	<DataMember()> _
	Public Property LastAccessedNavPageID As Integer
		Get
			Return Me._LastAccessedNavPageID
		End Get
		Set(value As Integer)
			Me._LastAccessedNavPageID = value
		End Set
	End Property

	Private _IPAddress As String
	<DataMember()> _
	Public Property IPAddress As String
		Get
			Return Me._IPAddress
		End Get
		Set(value As String)
			Me._IPAddress = value
		End Set
	End Property

	''' <summary>
	''' Set separately from LastAccessedNavPageID; neither setter updates the other, so the two
	''' values can disagree.
	''' </summary>
	Private m_NavPage As NavPage
	<DataMember()>
	Public Property NavPage As NavPage
		Get
			Return m_NavPage
		End Get
		Set(value As NavPage)
			m_NavPage = value
		End Set
	End Property
End Class
