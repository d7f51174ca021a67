''' <summary>
''' Lookup record with a description and active flag, linked to many TelehealthApptRequest records;
''' the constructor starts that collection as an empty set.
''' </summary>
Public Class ctApptRequestedTimeFrame
    Inherits ModelBase

    Public Sub New()
        TelehealthApptRequests = New HashSet(Of TelehealthApptRequest)
    End Sub

    Public Property Description As String

    Public Property IsActive As Boolean


    Public Overridable Property TelehealthApptRequests As ICollection(Of TelehealthApptRequest)


End Class
