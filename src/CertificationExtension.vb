' Data contract pairing a certification ID with a Certification object that is loaded on first
' read. Only the ID is serialized.
Imports System.Runtime.Serialization

<DataContract()> Public Class CertificationExtension
    Inherits ModelBase
    Private _CertificationID As Integer
    <DataMember()> Public Property CertificationID() As Integer
        Get
            Return _CertificationID
        End Get
        Set(ByVal value As Integer)
            _CertificationID = value
        End Set
    End Property

    Private m_Certification As Certification
    Public Property Certification() As Certification
        Get
            ' Loads only when nothing is cached and the ID is positive. Later changes to
            ' CertificationID do not reload it.
            If m_Certification Is Nothing AndAlso CertificationID > 0 Then
                m_Certification = Tormevo.Model.Certification.GetCertificationByID(CertificationID)
            End If
            Return m_Certification
        End Get
        Set(ByVal value As Certification)
            m_Certification = value
        End Set
    End Property

End Class
