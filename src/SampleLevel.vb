''' <summary>
''' The level a survey distribution list is sampled at; its Name is handed to the data services
''' together with the ID of the location at that level.
''' </summary>
Public Class SampleLevel
    Public Property Name As String
End Class
