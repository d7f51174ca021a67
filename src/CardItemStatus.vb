''' <summary>
''' Holds one card status record, with the status type and reason stored as 16-bit numbers.
''' </summary>
Public Class CardItemStatus
    Public Property HouseholdID As Integer
    Public Property IndividualID As Integer
    Public Property EBTCardNumber As String
    Public Property CardStatusDate As Date
    Public Property CardStatusTypeID As Int16
    Public Property CardStatusReasonID As Int16

End Class
