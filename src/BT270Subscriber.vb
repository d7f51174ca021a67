''' <summary>
''' Data holder for one person's record, linked to a submitter through the integer BT270SubmitterID.
''' RecipientDOB is nullable, so it may be absent. BeginDate and EndDate are plain DateTime values,
''' so they hold DateTime.MinValue when never set. No validation happens here. CardIssueDate is kept
''' as a string rather than a date, so its format depends on whoever fills it.
''' </summary>
Public Class BT270Subscriber
    Public Property ID As Integer
    Public Property BT270SubmitterID As Integer
    Public Property VendorTraceNumber As String
    Public Property OriginatingCompanyIdentifier As String
    Public Property LastName As String
    Public Property FirstName As String
    Public Property MiddleName As String
    Public Property IDCodeQualifier As String
    Public Property RecipientID As String
    Public Property SocialSecurityNumber As String
    Public Property PatientAcctNumber As String
    Public Property RecipientDOB As Nullable(Of DateTime)
    Public Property BeginDate As DateTime
    Public Property EndDate As DateTime
    Public Property CardControlNumber As String
    Public Property CardIssueDate As String
    Public Property RecipientGender As String
    Public Property RefIdQualifier As String
    Public Property RefPAcctQualifier As String
    Public Property DTPQualifier As String
    Public Property ServiceTypeCode As String

End Class
