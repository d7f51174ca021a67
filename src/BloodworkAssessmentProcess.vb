''' <summary>
''' Groups one assessment's certification, individual, family and bloodwork contact, keyed by
''' certification ID, with an optional delivery date left Nothing until set.
''' </summary>
Public Class BloodworkAssessmentProcess
    Public Property CertificationID As Integer
    Public Property Certification As Certification
    Public Property Individual As Individual
    Public Property Family As Family
    Public Property BloodworkContact As BloodworkContact

    ''' <summary>
    ''' Bind to File properties
    ''' </summary>
    Public Property DeliveryDate As DateTime?

    Public Sub New()

    End Sub

End Class
