' Declares the serializable part of the card deactivation. It holds the related transaction,
' issuance, family and foster individual. It resolves the deactivation reason lazily from
' configuration and builds a display name for the card holder. It also tests whether the reason
' counts as an EBT on-hold reason.
Imports System.Runtime.Serialization
<DataContract()> Partial Public Class FarmersMarketCardDeactivation
    Inherits ModelBase

    <DataMember()>
    Public Property InventoryTransaction As InventoryTransaction
    <DataMember()>
    Public Property CardIssuance As FarmersMarketCardIssuance = Nothing

    ''' <summary>
    ''' This property is not a DataMember, so it is not serialized. DeactivateIDCard reads its
    ''' ClinicID.
    ''' </summary>
    Public Property Family As Family

    <DataMember()>
    Public Property FosterIndividual As Individual

    Private _DeactivateReason As Tormevo.Model.Lookup.DeactivateReason
    <DataMember()>
    Public Property DeactivateReason As Lookup.DeactivateReason
        Get
            ' For an Int32, Nothing compares as 0, so a reason ID of 0 skips the lookup. Single
            ' throws when the configured list has no entry, or more than one entry, for the ID.
            If _DeactivateReason Is Nothing AndAlso lkDeactivateReasonID <> Nothing Then
                _DeactivateReason = Configuration.Current.DeactivateReason.Where(Function(_Item) _Item.ID = lkDeactivateReasonID).Single
            End If
            Return _DeactivateReason
        End Get
        Set(ByVal Value As Lookup.DeactivateReason)
            _DeactivateReason = Value
            ' Clearing the reason resets the ID to 0, so later reads return Nothing.
            If Value Is Nothing Then
                lkDeactivateReasonID = Nothing
            Else
                lkDeactivateReasonID = Value.ID
            End If
        End Set
    End Property

    Private m_CardHolderName As String

    Public ReadOnly Property CardHolderName As String
        Get
            If Me.CardIssuance Is Nothing Then Return ""

            ' A family issuance prefers the parent, guardian or caretaker and falls back to the
            ' proxy. The first and last names are joined by two spaces, so "Ann" and "Lee" give
            ' "Ann  Lee". Other issuances use the foster individual's FullName.
            If Me.CardIssuance.FamilyID.HasValue Then
                If (Me.CardIssuance.ParentGuardianCareTaker Is Nothing) Then
                    m_CardHolderName = Me.CardIssuance.Proxy.FirstName & "  " & Me.CardIssuance.Proxy.LastName
                Else
                    m_CardHolderName = Me.CardIssuance.ParentGuardianCareTaker.FirstName & "  " & Me.CardIssuance.ParentGuardianCareTaker.LastName
                End If
            Else
                m_CardHolderName = Me.CardIssuance.FosterIndividual.FullName
            End If

            Return m_CardHolderName
        End Get
    End Property


    ''' <summary>
    ''' Scans the configured EBT on-hold reason IDs for this record's reason ID. An empty list gives
    ''' False.
    ''' </summary>
    Public Function IsOnHold() As Boolean
        For Each relevantDeacReason In SystemConfiguration.Current.EBTOnHoldDeactivationReasonIDs()
            If relevantDeacReason = lkDeactivateReasonID Then
                Return True
            End If
        Next
        Return False
    End Function

End Class
