' Models one investigator's assignment to a case investigation, holding the user ID, the
' investigation ID and an optional reference to the CaseInvestigation object. The shared methods
' pass saves and deletes to the family data service.
Imports System.Runtime.Serialization

<DataContract> _
Public Class CaseInvestigator
    Inherits ModelBase

    <DataMember> _
    Public Overridable Property AppUserID As Integer

    <DataMember> _
    Public Overridable Property CaseInvestigationID As Integer
        Get
            Return _CaseInvestigationID
        End Get
        Set(value As Integer)

            ' Setting a different ID drops a loaded CaseInvestigation whose ID no longer matches,
            ' so the ID and the reference cannot disagree. Setting the same ID does nothing.
            If Not Object.Equals(Me._CaseInvestigationID, value) Then
                If Me.CaseInvestigation IsNot Nothing AndAlso Not Object.Equals(Me.CaseInvestigation.ID, value) Then
                    Me.CaseInvestigation = Nothing
                End If
                ' This the dependent and we should be able to shove a null in here if we want to.
                Me._CaseInvestigationID = value

            End If
        End Set
    End Property
    Private _CaseInvestigationID As Integer

    <DataMember> _
    Public Overridable Property CaseInvestigation As CaseInvestigation
        Get
            Return Me._CaseInvestigation
        End Get
        Set(value As CaseInvestigation)
            ' Only the reference is stored when it changes, and CaseInvestigationID keeps its
            ' value.
            If Not (Object.ReferenceEquals(Me._CaseInvestigation, value)) Then
                Dim _previousValue As CaseInvestigation = _CaseInvestigation
                Me._CaseInvestigation = value
            End If
        End Set
    End Property
    Private _CaseInvestigation As CaseInvestigation

    Public Shared Function Save(_CaseInvestigator As CaseInvestigator) As Integer
        Dim _FamilyDataService As IFamilyDataService = DataServicesFactory.GetFamilyDataservice
        Return _FamilyDataService.SaveCaseInvestigator(_CaseInvestigator)
    End Function

    ''' <summary>
    ''' Takes the investigation's ID, not an investigator's, and hands it to the data service
    ''' unchanged.
    ''' </summary>
    Public Shared Sub DeleteCaseInvestigators(_CaseInvestigationID As Integer)
        Dim _FamilyDataService As IFamilyDataService = DataServicesFactory.GetFamilyDataservice
        _FamilyDataService.DeleteCaseInvestigators(_CaseInvestigationID)
    End Sub
End Class
