''' <summary>
''' Reduces forecast participation by the share of participants that a wait list criteria removes,
''' phased in over the months after the criteria's effective date, and leaves food cost unchanged.
''' The criteria and its count of affected participants are loaded lazily and cached on the
''' instance. Changing WaitListCriteriaID clears both caches so they follow the new criteria.
''' AdjustmentToParticipation first checks that the criteria's state agency, local agency or clinic
''' belongs to the requested state agency. It then measures the loss against the last closed month's
''' participation count.
''' </summary>
<System.Runtime.Serialization.DataContract()> _
Public Class ForecastComponentWaitList
    Inherits ForecastComponentBaseClass

    <System.Runtime.Serialization.DataMember()> _
    Public Property ForecastComponentID() As Integer

    Private m_WaitListCriteriaID As Integer
    <System.Runtime.Serialization.DataMember()> _
    Public Property WaitListCriteriaID() As Integer
        Get
            Return m_WaitListCriteriaID
        End Get
        Set(value As Integer)
            ' Clearing only on an actual change keeps the cached values when the same ID is set
            ' again.
            If value <> m_WaitListCriteriaID Then
                m_Criteria = Nothing
                m_NumberOfEffectedParticipants = 0
            End If
            m_WaitListCriteriaID = value
        End Set
    End Property

    Private m_Criteria As WaitListCriteria
    Private ReadOnly Property Criteria() As WaitListCriteria
        Get
            ' Criteria loads only for a positive ID. With no ID, or a lookup that returns Nothing,
            ' it stays Nothing and the participation adjustment is 1.
            If WaitListCriteriaID > 0 And m_Criteria Is Nothing Then
                m_Criteria = WaitListCriteria.GetWaitListCriteriaByID(WaitListCriteriaID)
            End If
            Return m_Criteria
        End Get
    End Property
    Private m_NumberOfEffectedParticipants As Integer
    Private ReadOnly Property NumberOfEffectedParticipants() As Integer
        Get
            ' 0 marks the count as not yet computed, so a true result of 0 is recalculated on
            ' every access.
            If m_NumberOfEffectedParticipants = 0 Then
                m_NumberOfEffectedParticipants = WaitListCriteriaNode.CalculateForecastedParticipationLoss(Criteria)
            End If
            Return m_NumberOfEffectedParticipants
        End Get
    End Property

    Public Overrides Function AdjustmentToFoodCost(ByVal stateAgencyID As Integer, ByVal ParticipationMonthID As Integer, ByVal StartParticipationMonthID As Integer, Optional ByVal WicCategory As System.Nullable(Of Byte) = Nothing, Optional ByVal FoodCategory As FoodCategory = Nothing) As Decimal
        ' 1 leaves food cost unchanged.
        Return 1
    End Function

    Public Overrides Function AdjustmentToParticipation(ByVal stateAgencyID As Integer, ByVal ParticipationMonthID As Integer, ByVal StartParticipationMonthID As Integer, Optional ByVal WicCategory As System.Nullable(Of Byte) = Nothing) As Decimal
        If Criteria Is Nothing Then
            Return 1
        Else
            ' Only the first scope that has a value is checked, in the order state agency, local
            ' agency, clinic. The criteria applies only when that scope belongs to stateAgencyID.
            If Criteria.StateAgencyID.HasValue Then
                If Criteria.StateAgencyID.Value <> stateAgencyID Then
                    Return 1
                End If
            ElseIf Criteria.LocalAgencyID.HasValue Then
                Dim LocalAgency As LocalAgency = LocalAgency.GetLocalAgency(Criteria.LocalAgencyID.Value)
                ' An unknown local agency means the criteria is not applied.
                If LocalAgency Is Nothing Then
                    Return 1
                ElseIf LocalAgency.StateAgencyID <> stateAgencyID Then
                    Return 1
                End If
            ElseIf Criteria.ClinicID.HasValue Then
                ' Clinic membership is checked against the state agency's full list of clinic IDs
                ' on each call.
                If Not StateAgency.GetClinicIDs(stateAgencyID).Contains(Criteria.ClinicID.Value) Then
                    Return 1
                End If
            Else
                'Should never get here
                Return 1
            End If

            Dim CurrentMonth As ParticipationMonth = ParticipationMonth.GetParticipationMonth(ParticipationMonthID)

            ' A criteria that takes effect after the month ends has no effect on that month.
            If CurrentMonth Is Nothing OrElse Criteria.EffectiveDate > CurrentMonth.EndDate Then
                Return 1
            Else
                ' The last closed month is looked up for the stateAgencyID argument.
                Dim EndMonth As MonthEndClose = MonthEndClose.GetLastClosedMonth(stateAgencyID)

                If EndMonth Is Nothing Then
                    Return 1
                Else
                    ' This is the share of the last closed month's participants that the criteria
                    ' removes; for example, 120 affected out of 1000 gives 0.12.
                    Dim PercentOfParticipantsLost As Double = NumberOfEffectedParticipants / EndMonth.ParticipationCount
                    ' At or before five months back from the month's end, the full loss applies: 1
                    ' - 0.12 = 0.88.
                    If Criteria.EffectiveDate <= CurrentMonth.EndDate.AddMonths(-5) Then
                        Return (1 - PercentOfParticipantsLost)
                    Else
                        ' The first i whose cutoff falls before the effective date sets the
                        ' phase-in fraction i / 6. For a month ending June 30 and an April 15
                        ' effective date, i = 3 (March 30) is the first match, giving 1 - 0.12 * 3
                        ' / 6 = 0.94. The loop always returns by i = 5, because the test above
                        ' already excluded dates at or before the five-month cutoff.
                        For i As Integer = 1 To 5 Step 1
                            If Criteria.EffectiveDate > CurrentMonth.EndDate.AddMonths(-i) Then
                                Return 1 - (PercentOfParticipantsLost * (i / 6.0))
                            End If
                        Next
                    End If
                End If
            End If
        End If


    End Function

    Public Function Save() As Integer
        ' Here the service returns the ID itself rather than an object, and that ID is stored and
        ' returned.
        ID = DataServicesFactory.GetFinanceDataService().SaveorUpdateForecastComponentWaitList(Me)
        Return ID  'return wait list forecast component id
    End Function
    Public Shared Function GetAllWaitListForecastComponents() As IList(Of ForecastComponentWaitList)
        Return DataServicesFactory.GetFinanceDataService().GetAllWaitListForecastComponents()
    End Function
    Public Shared Function DeleteWaitlistForecastComponentbyId(ByVal forecastComponentWaitlistId As Integer) As Boolean
        ' The Boolean result comes directly from the service.
        Return DataServicesFactory.GetFinanceDataService().DeleteForecastComponentWaitListbyId(forecastComponentWaitlistId)
    End Function

End Class
