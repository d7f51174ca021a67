Imports System.Data.Common
Imports Tormevo.Model.Lookup
Imports Tormevo.Utilities.Helpers
Imports Tormevo.Utilities.Services
Imports Tormevo.Utilities.Interfaces
Imports System.Runtime.Serialization
''' <summary>
''' Only members marked DataMember cross the service boundary. WICCategory, AdjunctProof,
''' AdjunctProgram and IsEligible are not sent, and the receiving side rebuilds them from the ID
''' properties.
''' </summary>
<DataContract>
Public Class AdjunctDetail
    Inherits ModelBase

    Private m_IncomeContactID As Integer
    Private m_ctWICCategoryID As Integer
    Private m_WicCategory As Lookup.WICCategory
    Private m_lkAdjunctProofID As Integer?
    Private m_AdjunctProof As AdjunctProof
    Private m_adjunctProgramID As Integer
    Private m_IndividualID As Integer
    Private m_AdjunctProgram As AdjunctProgram
    Private m_IsVerified As Boolean
    Private m_VerifiedByAppUserID As Integer?
    Private m_ExternalProgramIdentifier As String
    Private m_VerificationDate As DateTime?

#Region "Properties"
    ''' <summary>
    ''' The IncomeContact associated with this Adjunct Detail
    ''' </summary>
    <DataMember>
    Public Property IncomeContactID As Integer
        Get
            Return m_IncomeContactID
        End Get
        Set(ByVal value As Integer)
            m_IncomeContactID = value
        End Set
    End Property
    ''' <summary>
    ''' This is the PK for the related Category (The WIC Category that the AdjunctProgram is for).
    ''' </summary>
    <DataMember>
    Public Property ctWICCategoryID As Integer
        Get
            Return m_ctWICCategoryID
        End Get
        Set(ByVal value As Integer)
            m_ctWICCategoryID = value
        End Set
    End Property
    ''' <summary>
    ''' The Category that the AdjunctProgram is for.
    ''' </summary>
    Public Property WICCategory As Lookup.WICCategory
        Get
            ' The category is looked up from configuration only while nothing is cached and the ID
            ' is positive, and Single throws if no category matches. Once cached, the object stays
            ' even if ctWICCategoryID is changed later.
            If ctWICCategoryID > 0 AndAlso m_WicCategory Is Nothing Then
                m_WicCategory = Tormevo.Model.Configuration.Current.WICCategories.Single(Function(x) x.ID = ctWICCategoryID)
            End If
            Return m_WicCategory
        End Get
        Set(ByVal value As Lookup.WICCategory)
            m_WicCategory = value
            ' Assigning Nothing clears the object but keeps ctWICCategoryID, so the next read
            ' loads the category again from that ID.
            If m_WicCategory IsNot Nothing Then
                m_ctWICCategoryID = m_WicCategory.ID
            End If
        End Set
    End Property

    ''' <summary>
    ''' This is the PK for the related AdjunctProof.
    ''' </summary>
    <DataMember>
    Public Property lkAdjunctProofID As Integer?
        Get
            Return m_lkAdjunctProofID
        End Get
        Set(ByVal value As Integer?)
            m_lkAdjunctProofID = value
        End Set
    End Property

    ''' <summary>
    ''' The proof provided for the AdjunctProgram.
    ''' </summary>
    Public Property AdjunctProof As AdjunctProof
        Get
            ' This follows the same caching rule as WICCategory. It loads once when
            ' lkAdjunctProofID is a positive value, and Single throws when configuration has no
            ' matching proof.
            If m_AdjunctProof Is Nothing AndAlso m_lkAdjunctProofID.HasValue AndAlso m_lkAdjunctProofID.Value > 0 Then
                m_AdjunctProof = Tormevo.Model.Configuration.Current.AdjunctProofs.Single(Function(x) x.ID = lkAdjunctProofID.Value)
            End If
            Return m_AdjunctProof
        End Get
        Set(ByVal value As AdjunctProof)
            m_AdjunctProof = value
            If m_AdjunctProof IsNot Nothing Then
                m_lkAdjunctProofID = m_AdjunctProof.ID
            End If
        End Set
    End Property

    ''' <summary>
    ''' The foreign key identifying the AdjunctProgram that the AdjunctDetail relates to.
    ''' </summary>
    <DataMember>
    Public Property AdjunctProgramID As Integer
        Get
            Return m_adjunctProgramID
        End Get
        Set(ByVal value As Integer)
            If Not m_adjunctProgramID.Equals(value) Then
                ' Reading AdjunctProgram here runs its lookup against the old ID, so the old ID
                ' must still resolve. A loaded program for a different ID is dropped before the
                ' new ID is stored.
                If (AdjunctProgram IsNot Nothing) AndAlso Not AdjunctProgram.ID.Equals(value) Then
                    AdjunctProgram = Nothing
                End If
                m_adjunctProgramID = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The IndividualID of the individual who is the subject of the AdjunctDetail
    ''' </summary>
    <DataMember>
    Public Property IndividualID As Integer
        Get
            Return m_IndividualID
        End Get
        Set(ByVal value As Integer)
            m_IndividualID = value
        End Set
    End Property

    ''' <summary>
    ''' The full name of the individual who is the subject of the AdjunctDetail
    ''' </summary>
    <DataMember>
    Public Property IndividualFullName As String

    ''' <summary>
    ''' The AdjunctProgram that this AdjunctDetail is for
    ''' </summary>
    Public Property AdjunctProgram As AdjunctProgram
        Get
            ' This lookup is not cached. Every read with a nonzero ID re-queries
            ' IncomeContact.AdjunctPrograms and replaces any program that was assigned. Single
            ' throws if the ID is missing from that list.
            If AdjunctProgramID <> 0 Then
                m_AdjunctProgram = IncomeContact.AdjunctPrograms.Single(Function(x) x.ID = AdjunctProgramID)
            End If
            Return m_AdjunctProgram
        End Get
        Set(ByVal value As AdjunctProgram)
            m_AdjunctProgram = value
            ' Assigning Nothing keeps AdjunctProgramID, and the next read reloads the program from
            ' it.
            If m_AdjunctProgram IsNot Nothing Then
                m_adjunctProgramID = m_AdjunctProgram.ID
            End If
        End Set
    End Property

    ''' <summary>
    ''' True if the AdjunctProgram has been verified.
    ''' </summary>
    <DataMember>
    Public Property IsVerified As Boolean
        Get
            Return m_IsVerified
        End Get
        Set(ByVal value As Boolean)
            m_IsVerified = value
        End Set
    End Property

    ''' <summary>
    ''' The app user who verified the Adjunctprogram.
    ''' </summary>
    <DataMember>
    Public Property VerifiedByAppUserID As Integer?
        Get
            Return m_VerifiedByAppUserID
        End Get
        Set(ByVal value As Integer?)
            m_VerifiedByAppUserID = value
        End Set
    End Property

    ''' <summary>
    ''' This is the string identifying the participation id in the external system
    ''' </summary>
    <DataMember>
    Public Property ExternalProgramIdentifier As String
        Get
            Return m_ExternalProgramIdentifier
        End Get
        Set(ByVal value As String)
            m_ExternalProgramIdentifier = value
        End Set
    End Property

    ''' <summary>
    ''' Date when verification was performed
    ''' </summary>
    <DataMember>
    Public Property VerificationDate As DateTime?
        Get
            Return m_VerificationDate
        End Get
        Set(ByVal value As DateTime?)
            m_VerificationDate = value
        End Set
    End Property
#End Region

#Region "Functional Properties"
    ''' <summary>
    ''' True only with a positive program ID and a recorded verification. It is not serialized, so
    ''' each side computes it.
    ''' </summary>
    Public ReadOnly Property IsEligible As Boolean
        Get
            Return (Me.AdjunctProgramID > 0) AndAlso Me.IsVerified
        End Get
    End Property

#End Region

#Region "Functions"
    ''' <summary>
    ''' Copies the values of this instance to a target AdjunctDetail
    ''' </summary>
    ''' <param name="Target">The target AdjunctDetail to which the values will be copied</param>
    ''' <remarks>
    ''' Caution - not all values are copied.
    ''' </remarks>
    Public Sub CopyValuesTo(ByVal Target As AdjunctDetail)
        ' IDs are copied before the related objects. Each object setter overwrites its ID when the
        ' object is non-null and leaves the copied ID when it is Nothing. Reading AdjunctProgram
        ' can throw if its ID is not in IncomeContact.AdjunctPrograms. IndividualFullName is not
        ' copied.
        With Target
            .ID = ID
            .IncomeContactID = IncomeContactID
            .IndividualID = IndividualID
            .lkAdjunctProofID = lkAdjunctProofID
            .AdjunctProgramID = AdjunctProgramID
            .AdjunctProgram = AdjunctProgram
            .AdjunctProof = AdjunctProof
            .ctWICCategoryID = ctWICCategoryID
            .IsVerified = IsVerified
            .VerifiedByAppUserID = VerifiedByAppUserID
            .VerificationDate = VerificationDate
            .ExternalProgramIdentifier = ExternalProgramIdentifier
            .WICCategory = WICCategory
        End With
    End Sub


    ''' <summary>
    ''' Delegates to the certification data service and uses no instance state.
    ''' </summary>
    Public Shared Function VerifyExternalAdjunctProgramParticipation(ByVal Criteria As AdjunctProgramVerificationCriteria) As AdjunctProgramVerificationResponse
        Return DataServicesFactory.GetCertificationDataService.VerifyExternalAdjunctProgramParticipation(Criteria)
    End Function

#End Region

End Class
