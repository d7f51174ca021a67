' Links an appointment template import to a source appointment type, keeping an integer key beside
' each object reference. Only the two IDs are data members. Assigning a non-null object copies its
' ID into the key, and the appointment type object is fetched from its key on first read.
Imports System.Runtime.Serialization

<DataContract()>
Public Class AppointmentTemplateImportAppointmentType
    Inherits ModelBase

    Sub New()
    End Sub

    ''' <summary>
    ''' Backing store for AppointmentTemplateImportID; it is an auto-property, not a field, and the
    ''' AppointmentTemplateImport setter writes it directly.
    ''' </summary>
    Private Property m_AppointmentTemplateImportID As Integer

    Friend m_FromAppointmentTypeID As Integer

    <DataMember()>
    Public Property FromAppointmentTypeID() As Integer
        Get
            Return Me.m_FromAppointmentTypeID
        End Get
        Set
            Me.m_FromAppointmentTypeID = Value
        End Set
    End Property

    <DataMember()>
    Public Property AppointmentTemplateImportID As Integer
        Get
            Return Me.m_AppointmentTemplateImportID
        End Get
        Set
            Me.m_AppointmentTemplateImportID = Value
        End Set
    End Property

    Private m_FromAppointmentType As AppointmentType
    Public Property FromAppointmentType As AppointmentType
        Get
            ' A fetch happens only when nothing is held and the key is positive, so key 0 returns
            ' Nothing with no call. A Nothing result is not kept, so the next read fetches again.
            ' Changing FromAppointmentTypeID later does not drop an object already held.
            If Me.m_FromAppointmentType Is Nothing AndAlso Me.m_FromAppointmentTypeID > 0 Then
                Me.m_FromAppointmentType = GetAppointmentType(Me.m_FromAppointmentTypeID)
            End If

            Return Me.m_FromAppointmentType
        End Get
        Set
            Me.m_FromAppointmentType = Value

            ' Only a non-null object updates the key. Assigning Nothing keeps the old ID, so a
            ' later read with that ID above zero loads the type again.
            If Me.m_FromAppointmentType IsNot Nothing Then _
                If Not Object.Equals(Me.FromAppointmentTypeID, Me.m_FromAppointmentType.ID) Then Me.m_FromAppointmentTypeID = Me.m_FromAppointmentType.ID
        End Set
    End Property


    Private m_AppointmentTemplateImport As AppointmentTemplateImport
    Public Property AppointmentTemplateImport As AppointmentTemplateImport
        Get
            Return Me.m_AppointmentTemplateImport
        End Get
        Set
            Me.m_AppointmentTemplateImport = Value

            If Me.m_AppointmentTemplateImport IsNot Nothing Then _
                If Not Object.Equals(Me.m_AppointmentTemplateImportID, Me.m_AppointmentTemplateImport.ID) Then Me.m_AppointmentTemplateImportID = Me.m_AppointmentTemplateImport.ID
        End Set
    End Property


End Class
