' Plain data classes for eligibility records. FREligibility holds a type number, a start and end
' date, a reference string and optional child, participant and BT271EB links. FREligibilityArchive
' repeats those fields without the BT271EB link and adds RemovedDate. FREligibilityType holds a
' description and a source number.
#Region "FREligibility"
Public Class FREligibility
	Public Property ID As Integer
	Public Property ChildID As Integer?
	Public Property FREligibilityTypeID As Integer
	Public Property StartDate As Date
	''' <summary>
	''' StartDate and EndDate cannot be null, so an unset date reads as Date.MinValue (1 January
	''' 0001), while the nullable ReceivedDate stays Nothing.
	''' </summary>
	Public Property EndDate As Date
	Public Property EligibilityRef As String
	Public Property AuditID As Integer
	Public Property ReceivedDate As Date?
    Public Property Participant_FK As Integer?

    ''' <summary>
    ''' The BT271EB link is held both as a nullable key and as an object reference, and either may
    ''' be Nothing.
    ''' </summary>
    Public Property BT271EBID As Integer?
    Public Overridable Property BT271EB As BT271EB
End Class
#End Region

#Region "FREligibilityArchive"
Public Class FREligibilityArchive
	Public Property ID As Integer
	Public Property ChildID As Integer?
	Public Property FREligibilityTypeID As Integer
	Public Property StartDate As Date
	Public Property EndDate As Date
	Public Property EligibilityRef As String
	Public Property AuditID As Integer
	Public Property ReceivedDate As Date?
	Public Property Participant_FK As Integer?
	Public Property RemovedDate As Date?
End Class
#End Region

#Region "FREligibilityType"
Public Class FREligibilityType
    Public Property ID As Integer
    Public Property Description As String
    Public Property FRSourceID As Integer
    Public Property AuditID As Integer
End Class
#End Region
