''' <summary>
''' Holds an individual's appointment ID with its last update time and an optional second update
''' time.
''' </summary>
Public Class AppointmentUpdateStatus
    Inherits ModelBase

    Public Property IndividualID As Integer
    Public Property AppointmentID As Integer
    Public Property THLastUpdatedDateTime As DateTime
    Public Property XRDSLastUpdatedDateTime As DateTime?

End Class
