' Assigns a clinic to a regional area for a span of dates, with a required start and an optional
' end. The ID setters write only when the value differs. Two private fixups copy the IDs of the
' creating and last-modifying users into the matching ID properties on ModelBase.
Imports System.Runtime.Serialization

<Serializable>
<DataContract>
Public Class RegionalAreaClinic
    Inherits ModelBase

    Sub New()
        MyBase.New()
    End Sub

#Region "Properties"

    <DataMember()>
    Public Overridable Property RegionalAreaID As Integer
        Get
            Return Me.m_RegionalAreaID
        End Get
        Set(value As Integer)
            ' Object.Equals compares the boxed integers, so the write is skipped only for an equal
            ' value; the result is the same as a plain assignment.
            If Not Object.Equals(Me.m_RegionalAreaID, value) Then Me.m_RegionalAreaID = value
        End Set
    End Property
    Friend m_RegionalAreaID As Integer


    <DataMember()>
    Public Overridable Property ClinicID As Integer
        Get
            Return Me.m_ClinicID
        End Get
        Set(value As Integer)
            If Not Object.Equals(Me.m_ClinicID, value) Then Me.m_ClinicID = value
        End Set
    End Property
    Friend m_ClinicID As Integer

    <DataMember()>
    Public Property EffectiveStartDate As Date
        Get
            Return m_EffectiveStartDate
        End Get
        Set
            m_EffectiveStartDate = Value
        End Set
    End Property
    Private m_EffectiveStartDate As Date

    <DataMember()>
    Public Property EffectiveEndDate As Date?
        Get
            Return m_EffectiveEndDate
        End Get
        Set
            m_EffectiveEndDate = Value
        End Set
    End Property
    Private m_EffectiveEndDate As Date?

#End Region


#Region "Private Methods"

    ''' <summary>
    ''' Copies the ID of the assigned CreatedByAppUser into CreatedByAppUserID when they differ. A
    ''' Nothing user leaves the ID as it is.
    ''' </summary>
    Private Sub FixupCreatedByAppUser(previousValue As AppUser)
        If Me.CreatedByAppUser IsNot Nothing Then
            If Not Object.Equals(Me.CreatedByAppUserID, Me.CreatedByAppUser.ID) Then Me.CreatedByAppUserID = Me.CreatedByAppUser.ID
        End If
    End Sub

    ''' <summary>
    ''' Applies the same rule to LastModifiedByAppUser and LastModifiedByAppUserID.
    ''' </summary>
    Private Sub FixupLastModifiedByAppUser(previousValue As AppUser)
        If Me.LastModifiedByAppUser IsNot Nothing Then
            If Not Object.Equals(Me.LastModifiedByAppUserID, Me.LastModifiedByAppUser.ID) Then Me.LastModifiedByAppUserID = Me.LastModifiedByAppUser.ID
        End If
    End Sub

#End Region


End Class
