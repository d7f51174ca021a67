' Carries the criteria for validating one price survey: its IDs, dates, vendor IDs to cascade to,
' and UPC lines. The parameterless constructor sets IsSubCategoryLevel from system configuration.
' The survey constructor chains to it first, so the flag is set whichever constructor is used, and
' then copies fields from the given survey.
Imports Tormevo.Utilities
Imports System.Runtime.Serialization

<DataContract()>
Public Class PriceSurveyValidationFilter
    Inherits ModelBase


#Region " DataMembers "

    <DataMember()>
    Public Property PriceSurveyID As Integer?

    <DataMember()>
    Public Property PeerGroupID As Integer?

    <DataMember()>
    Public Property VendorID As Integer?

    <DataMember()>
    Public Property EffectiveDate As Date?

    <DataMember()>
    Public Property SurveyDate As Date?

    <DataMember()>
    Public Property IsSubCategoryLevel As Boolean

    <DataMember()>
    Public Property CascadeVendorIDs As List(Of Integer)

    <DataMember()>
    Public Property PriceSurveyUPCs As List(Of PriceSurveyUpc)

#End Region

#Region " Methods "

    Public Sub New()
        IsSubCategoryLevel = SystemConfiguration.Current.IsSubcategoryLevelPriceSurvey()
    End Sub

    Sub New(PriceSurvey As PriceSurvey)
        Me.New()
        ' A Nothing survey leaves every field at its default except IsSubCategoryLevel.
        If PriceSurvey IsNot Nothing Then
            Me.PriceSurveyID = PriceSurvey.ID
            Me.PeerGroupID = PriceSurvey.VendorPeerGroupId
            Me.VendorID = PriceSurvey.VendorID
            ' A CreatedDate equal to the default Date, which is what VB's Nothing compares as, is
            ' replaced by the current time.
            Me.CreatedDate = If(PriceSurvey.CreatedDate <> Nothing, PriceSurvey.CreatedDate, TormevoDateTime.Now)
            Me.SurveyDate = PriceSurvey.SurveyDate
            Me.EffectiveDate = PriceSurvey.EffectiveDate
            Me.CascadeVendorIDs = PriceSurvey.VendorIdsToCascade
            If PriceSurvey.PriceSurveyUpcs IsNot Nothing Then
                ' ToList gives this filter its own list of the survey's UPC lines.
                Me.PriceSurveyUPCs = PriceSurvey.PriceSurveyUpcs.ToList()
            End If
        End If
    End Sub

#End Region

End Class
