
''' <summary>
''' Model tying an individual and an appointment to an optional anthropometric/lab data source
''' record through a nullable ID.
''' </summary>
Public Class TelehealthAnthroLab
    Inherits ModelBase

    Public Property IndividualID As Integer
    Public Property AppointmentID As Integer
    Public Property ctAnthroLabDataSourceID As Integer?
    Public Overridable Property ctAnthroLabDataSource As ctAnthroLabDataSource


End Class
