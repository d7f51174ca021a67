' Records a refused nutrition education contact with the contact's ID and an optional refusal
' reason, date and comment. The reason object is resolved lazily from the configured lookup list
' and kept in step with its ID. Two shared functions fetch refusals through the care plan data
' service, either by contact or by clinic list and date range.
Option Compare Binary
Option Explicit On
Option Strict On

Imports System.Runtime.Serialization
Imports Tormevo.Model.Lookup

<DataContract()>
Public Class NutritionEducationContactRefusal
    Inherits ModelBase

#Region "Properties"

    <DataMember()>
    Public Property NutritionEducationContactID As Int32

    <DataMember()>
    Public Property NutritionalEducationRefusedReasonID As Int32?

    Public Property NutritionEducationContact As NutritionEducationContact

    <DataMember()>
    Public Property RefusedDate As Date?

    <DataMember()>
    Public Property RefusedComment As String

#End Region

#Region "Navigation Properties"

    Private m_RefusedReason As NutritionalEducationRefusedReason
    Public Property NutritionalEducationRefusedReason As Model.Lookup.NutritionalEducationRefusedReason
        Get
            ' A missing or zero ID leaves the reason as Nothing. Otherwise the match is looked up
            ' once and cached, and Single throws if the list holds no entry or several entries
            ' with that ID.
            If (m_RefusedReason Is Nothing) _
                AndAlso (NutritionalEducationRefusedReasonID IsNot Nothing AndAlso NutritionalEducationRefusedReasonID <> 0) Then
                m_RefusedReason = Configuration.Current.NutritionalEducationRefusedReasons.Where(Function(_Item) _Item.ID = NutritionalEducationRefusedReasonID.Value).Single()
            End If
            Return m_RefusedReason
        End Get
        Set(ByVal value As Model.Lookup.NutritionalEducationRefusedReason)
            ' The cache is only replaced here, so assigning the ID alone does not refresh an
            ' already loaded reason.
            m_RefusedReason = value
            ' reset FK if nav property is changed...
            If value Is Nothing Then
                NutritionalEducationRefusedReasonID = Nothing
            Else
                NutritionalEducationRefusedReasonID = value.ID
            End If
        End Set
    End Property

    Public Property Individual As Individual


#End Region

#Region "Methods"

    Public Shared Function GetNutritionEducationContactRefusedByContactID(ContactID As Integer) As IList(Of NutritionEducationContactRefusal)
        Dim _service = DataServicesFactory.GetCarePlanDataService()
        Return _service.GetNutritionEducationContactRefusedByContactID(ContactID)
    End Function

    Public Shared Function NutritionEducationClassRefusalsByClinicIDList(StartDate As Date, EndDate As Date, ClinicIDs As List(Of Integer)) As List(Of NutritionEducationContactRefusal)
        Dim _service = DataServicesFactory.GetCarePlanDataService()
        Return _service.NutritionEducationClassRefusalsByClinicIDList(StartDate, EndDate, ClinicIDs)
    End Function

#End Region

End Class
