' Models one step of a vendor authorization, linked to its parent by VendorAuthorizationID and to
' system-defined and user-defined step types taken from the lookups in Configuration.Current.
' Completion is recorded as a user ID and a time. Each lookup property keeps its object and its ID
' in step, and the shared method saves a step through the vendor data service.
Imports Tormevo.Framework
Imports Tormevo.Framework.Utilities

Public Class VendorAuthorizationStep
    Inherits ModelBase

    Private m_SystemDefinedVendorAuthorizationStep As Lookup.SystemDefinedVendorAuthorizationStep
    Private m_UserDefinedVendorAuthorizationStep As Lookup.UserDefinedVendorAuthorizationStep
    Private m_DisplayOrder As Integer

    Public Sub New()
    End Sub

    Public Overridable Property VendorAuthorizationID As Integer

    Public Overridable Property SystemDefinedVendorAuthorizationStepID As Integer?

    Public Overridable Property UserDefinedVendorAuthorizationStepID As Integer?

    Public Overridable Property CompletedByAppUserID As Integer?

    Public Overridable Property CompletedDatetime As Date?

    Public Overridable Property Comment As String

    Public Overridable Property CompletedByAppUser As AppUser

    Public Property SystemDefinedVendorAuthorizationStep As Lookup.SystemDefinedVendorAuthorizationStep
        Get
            ' For a nullable ID, Nothing <> 0 gives Nothing, which If treats as False, so a
            ' Nothing or zero ID returns Nothing unless an object was cached. Otherwise Single
            ' needs exactly one configured step with that ID.
            If m_SystemDefinedVendorAuthorizationStep Is Nothing AndAlso SystemDefinedVendorAuthorizationStepID <> 0 Then
                m_SystemDefinedVendorAuthorizationStep = (From _Item In Configuration.Current.SystemDefinedVendorAuthorizationSteps Where _Item.ID = Me.SystemDefinedVendorAuthorizationStepID).Single
            End If
            Return m_SystemDefinedVendorAuthorizationStep
        End Get
        Set(value As Lookup.SystemDefinedVendorAuthorizationStep)
            ' Keeps the ID in step with the object: assigning Nothing clears both, so the next
            ' read returns Nothing.
            m_SystemDefinedVendorAuthorizationStep = value
            If value IsNot Nothing Then
                SystemDefinedVendorAuthorizationStepID = value.ID
            Else
                SystemDefinedVendorAuthorizationStepID = Nothing
            End If
        End Set
    End Property

    Public Property UserDefinedVendorAuthorizationStep As Lookup.UserDefinedVendorAuthorizationStep
        Get
            ' Works like the system-defined lookup above: it resolves lazily from the configured
            ' user-defined steps, caches the result and skips the lookup when the ID is Nothing or
            ' zero.
            If m_UserDefinedVendorAuthorizationStep Is Nothing AndAlso UserDefinedVendorAuthorizationStepID <> 0 Then
                m_UserDefinedVendorAuthorizationStep = (From _Item In Configuration.Current.UserDefinedVendorAuthorizationSteps Where _Item.ID = Me.UserDefinedVendorAuthorizationStepID).Single
            End If
            Return m_UserDefinedVendorAuthorizationStep
        End Get
        Set(value As Lookup.UserDefinedVendorAuthorizationStep)
            m_UserDefinedVendorAuthorizationStep = value
            If value IsNot Nothing Then
                UserDefinedVendorAuthorizationStepID = value.ID
            Else
                UserDefinedVendorAuthorizationStepID = Nothing
            End If
        End Set
    End Property

    Public Property DisplayOrder As Integer
        Get
            Return m_DisplayOrder
        End Get
        Set(value As Integer)
            m_DisplayOrder = value
        End Set
    End Property

    Public Shared Function UpdateVendorAuthorizationStep(VendorAuthorizationStep As VendorAuthorizationStep) As VendorAuthorizationStep
        Dim DataService = DataServicesFactory.GetVendorDataservice()
        ' Returns whatever step the data service gives back after saving.
        Return DataService.UpdateVendorAuthorizationStep(VendorAuthorizationStep)
    End Function

End Class
