' Holds one row of a price survey search, combining vendor, date and status fields, and derives
' the values shown and acted on from them. The status lookup object is resolved from
' Configuration.Current on first read and cached, and the setter keeps it and PriceSurveyStatusID
' in step. The display text comes from the status ID plus the effective and expiration dates
' compared with today. The vendor delete rule is decided from the status ID and the
' vendor-submitted flag.
Imports Tormevo.Framework

Public Class PriceSurveySearchResult
    Inherits ModelBase

    Public Property VendorID As Integer
    Public Property VendorName As String
    Public Property SurveyDate As Date
    Public Property EffectiveDate As Date
    Public Property ExpirationDate As Date?
    Public Property PriceSurveyStatusID As Integer
    Public Property PriceSurveyUpcs As ICollection(Of PriceSurveyUpc)
    Public Property UploadFilename As String
    Public Property IsVendorSubmitted As Boolean?
    Public Property VendorPeerGroupName As String
    Public Property VendorParentName As String
    Public Property DaysSinceLastFoodBasketAnalysis As Integer?
    Public Property DaysSinceLastPriceSurveySubmittal As Integer?
    Public Property LastAnalysisDate As Date?
    Public Property VendorWicId As String
    Public Property VendorStoreTypeId As Integer
    Public Property VendorStoreTypeName As String
    Public Property FoodBasketAnalysisID As Integer?

    Public Property PriceSurveyStatus As Lookup.PriceSurveyStatus
        Get
            ' A zero status ID converts to False here, so no lookup runs and Nothing is returned;
            ' otherwise Single throws unless exactly one configured status has that ID.
            If m_PriceSurveyStatus Is Nothing AndAlso PriceSurveyStatusID Then
                m_PriceSurveyStatus = Configuration.Current.PriceSurveyStatuses.Where(Function(_Item) _Item.ID = PriceSurveyStatusID).Single()
            End If
            Return m_PriceSurveyStatus
        End Get
        Set(value As Lookup.PriceSurveyStatus)
            m_PriceSurveyStatus = value
            ' Copies the ID so PriceSurveyStatusID and the cached lookup agree for the display and
            ' delete rules.
            PriceSurveyStatusID = value.ID
        End Set
    End Property
    Private m_PriceSurveyStatus As Lookup.PriceSurveyStatus

    Public Property PriceSurveySubmittedBy As String
        Get
            Return m_PriceSurveySubmittedBy
        End Get
        Set(value As String)
            m_PriceSurveySubmittedBy = value
        End Set
    End Property
    Private m_PriceSurveySubmittedBy As String
    Public ReadOnly Property PriceSurveyStatusDisplay As String
        Get
            Select Case Me.PriceSurveyStatusID
                Case PriceSurvey.PriceSurveyStatuses.Current
                    ' Expiry is checked before the effective date, so a survey that expired
                    ' yesterday shows Expired even though its effective date has passed; with no
                    ' expiration date and an effective date of tomorrow it shows Pending.
                    If Me.ExpirationDate.HasValue AndAlso Me.ExpirationDate < Date.Today Then
                        Return PriceSurvey.PriceSurveyStatusesDisplay.Expired.StringValue
                    ElseIf Me.EffectiveDate > Date.Today Then
                        Return PriceSurvey.PriceSurveyStatusesDisplay.Pending.StringValue
                    ElseIf Me.EffectiveDate <= Date.Today Then
                        Return PriceSurvey.PriceSurveyStatusesDisplay.Current.StringValue
                    End If
                Case PriceSurvey.PriceSurveyStatuses.Unsubmitted
                    Return PriceSurvey.PriceSurveyStatusesDisplay.Unsubmitted.StringValue
                Case PriceSurvey.PriceSurveyStatuses.DeniedEarlySubmission
                    Return PriceSurvey.PriceSurveyStatusesDisplay.DeniedEarlySubmission.StringValue
                Case PriceSurvey.PriceSurveyStatuses.DeniedPriceOverage
                    Return PriceSurvey.PriceSurveyStatusesDisplay.DeniedPriceOverage.StringValue
                Case PriceSurvey.PriceSurveyStatuses.DeniedResubmissionDenial
                    Return PriceSurvey.PriceSurveyStatusesDisplay.DeniedResubmissionDenial.StringValue
                Case PriceSurvey.PriceSurveyStatuses.Deleted
                    Return PriceSurvey.PriceSurveyStatuses.Deleted.StringValue
                ' Any status ID not matched above throws rather than returning a blank display.
                Case Else
                    Throw New NotImplementedException
            End Select
            Return m_PriceSurveyStatusDisplay
        End Get
    End Property
    Private ReadOnly m_PriceSurveyStatusDisplay As String
    Public ReadOnly Property IsVendorSubmittedDisplay As String
        Get
            ' A Nothing value does not count as true here, so a survey with no submitter flag
            ' shows WIC Staff.
            If Me.IsVendorSubmitted Then
                Return "Vendor"
            Else
                Return "WIC Staff"
            End If
        End Get
    End Property
    ''' <summary> Returns whether the Vendor can Delete the Survey at this time. </summary>
    Public ReadOnly Property CanVendorDelete As Boolean
        Get
            Select Case PriceSurveyStatusID
                ' A status of zero or Unsubmitted lets the vendor delete unless the survey is
                ' flagged as not vendor-submitted; a missing flag defaults to allowing it.
                Case 0, PriceSurvey.PriceSurveyStatuses.Unsubmitted
                    Return Me.IsVendorSubmitted.GetValueOrDefault(True)
                Case PriceSurvey.PriceSurveyStatuses.Current
                    Return Me.IsVendorSubmitted.IsEmpty()
                Case Else
                    Return False
            End Select
        End Get
    End Property

End Class
