' Describes a physician for medical documentation as a data contract holding a linked person, that
' person's ID and a telephone number. Its one method fetches every physician record from the
' family data service.
Imports System.Runtime.Serialization

<DataContract()>
Public Class MedicalDocumentationPhysician
    Inherits ModelBase



    Private m_Person As Person
    Private m_TelephoneNumber As String
    Private m_PersonID As Integer
    Private m_MedicalDocumentations As IList(Of MedicalDocumentation)


#Region "Properties"

    ''' <summary>
    ''' Not marked as a data member, so it is left out when the physician is serialized.
    ''' </summary>
    Public ReadOnly Property MedicalDocumentations As IList(Of MedicalDocumentation)
        Get
            Return m_MedicalDocumentations
        End Get
    End Property

    <DataMember()>
    Public Property Person As Person
        Get
            Return m_Person
        End Get
        Set(value As Person)
            m_Person = value
        End Set
    End Property

    <DataMember()>
    Public Property TelephoneNumber As String
        Get
            Return m_TelephoneNumber
        End Get
        Set(value As String)
            m_TelephoneNumber = value
        End Set
    End Property

    <DataMember()>
    Public Property PersonID As Integer
        Get
            Return m_PersonID
        End Get
        Set(value As Integer)
            m_PersonID = value
        End Set
    End Property

#End Region

#Region "Methods"

    ''' <summary>
    ''' An instance method that uses no state of its instance, so any instance, even a new one,
    ''' returns the same full list from the family data service.
    ''' </summary>
    Public Function GetAllMedicalDocumentationPhysician() As IList(Of MedicalDocumentationPhysician)
        Return DataServicesFactory.GetFamilyDataservice().GetAllMedicalDocumentationPhysician()
    End Function

#End Region

End Class
