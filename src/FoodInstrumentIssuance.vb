' Holds an individual's issuance settings and a list of food prescriptions keyed by date, and
' tracks whether any added prescription has Medicaid-funded details. Prescriptions are added with
' AddFoodPrescription, looked up by date, and removed one date at a time or all at once. The
' Medicaid flag is set when a prescription is added and is reset only by the parameterless
' ClearFoodPrescriptions. HasMedicaidFood checks only the one prescription found for a given date.
Imports System.Linq

Public Class FoodInstrumentIssuance

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Both enable flags start as True, so an issuance is enabled until a caller sets otherwise.
    ''' </summary>
    Private m_IsEnable As Boolean = True
    Private m_MaximumBenefit As Decimal
    Private m_IsEnableAttende As Boolean = True
    Private m_IsMomOf6MonthOldThatGetsTooMuchFormulaForThemToReceiveFood As Boolean = False

    Public Property IsMomOf6MonthOldThatGetsTooMuchFormulaForThemToReceiveFood As Boolean
        Set(value As Boolean)
            m_IsMomOf6MonthOldThatGetsTooMuchFormulaForThemToReceiveFood = value
        End Set
        Get
            Return m_IsMomOf6MonthOldThatGetsTooMuchFormulaForThemToReceiveFood
        End Get
    End Property

#Region "Redesign for Jitterbug workflow - 7/16/2024"
    Public Property ParticipantRelationshipBeginsInMonthX As Integer

    Public Property IsNotLinkedToInfant As Boolean
#End Region

    Public Property Individual As Individual
    Public Property IssuanceFrequency As Lookup.IssuanceFrequency
    Public Property FirstBenefitProration As ProrationRule
    Public Property Certification As Certification

    Public Property IsEnable As Boolean
        Set(value As Boolean)
            m_IsEnable = value
        End Set
        Get
            Return m_IsEnable
        End Get
    End Property

    Public Property MaximumBenefit As Decimal
        Set(value As Decimal)
            m_MaximumBenefit = value
        End Set
        Get
            Return m_MaximumBenefit
        End Get
    End Property

    Public Property NutritionEducationClassAttendee As NutritionEducationClassAttendee

    ''' <summary>
    ''' Created on the first add. Several pairs may share a date, since adding never replaces an
    ''' existing entry.
    ''' </summary>
    Private m_FoodPrescriptions As List(Of KeyValuePair(Of DateTime, FoodPrescription))
    Private m_HasMedicaidPrescription As Boolean

    Public ReadOnly Property HasMedicaidPrescription As Boolean
        Get
            Return m_HasMedicaidPrescription
        End Get
    End Property

    ''' <summary>
    ''' Once any added prescription has a Medicaid detail, HasMedicaidPrescription stays True until
    ''' the full clear, even if that date is later removed.
    ''' </summary>
    Public Sub AddFoodPrescription(FDTU As DateTime, FoodRx As FoodPrescription)
        If m_FoodPrescriptions Is Nothing Then
            m_FoodPrescriptions = New List(Of KeyValuePair(Of DateTime, FoodPrescription))
        End If
        m_FoodPrescriptions.Add(New KeyValuePair(Of DateTime, FoodPrescription)(FDTU, FoodRx))

        Dim _Details = FoodRx.GetFoodPrescriptionDetails

        Dim _Medicaid = From _Detail In _Details
                        Where _Detail.ctAlternateFundingSouceID = Framework.Enums.AlternativeFundingSource.Medicaid
                        Select _Detail
        If _Medicaid.Count <> 0 Then
            m_HasMedicaidPrescription = True
        End If

    End Sub

    Public Function RetrieveFoodPrescription(FDTU As DateTime) As FoodPrescription
        If m_FoodPrescriptions Is Nothing Then Return Nothing
        ' When a date has several prescriptions, the one with the highest ID wins, for example ID
        ' 12 over ID 9. The result is Nothing when no pair has that date.
        Dim _Rx = From p In m_FoodPrescriptions Where p.Key = FDTU Order By p.Value.ID Descending Select p.Value
        Return _Rx.FirstOrDefault
    End Function

    Public Sub ClearFoodPrescriptions(FDTU As DateTime)
        If m_FoodPrescriptions Is Nothing Then Return
        ' Takes the first pair for the date in insertion order. This may not be the highest-ID
        ' pair that RetrieveFoodPrescription returns.
        Dim _Rx = From p In m_FoodPrescriptions Where p.Key = FDTU Select p.Value
        Dim _OldRx As FoodPrescription = _Rx.FirstOrDefault
        Dim _Pair As New KeyValuePair(Of DateTime, FoodPrescription)(FDTU, _OldRx)
        ' Removes the first equal pair, so only one of several same-date entries goes per call.
        m_FoodPrescriptions.Remove(_Pair)
    End Sub

    Public Sub ClearFoodPrescriptions()
        If m_FoodPrescriptions IsNot Nothing AndAlso m_FoodPrescriptions.Count <> 0 Then
            m_FoodPrescriptions.Clear()
        End If
        m_HasMedicaidPrescription = False
    End Sub

    ''' <summary>
    ''' Checks only the highest-ID prescription for that date, not every prescription added for it.
    ''' </summary>
    Public Function HasMedicaidFood(FDTU As DateTime) As Boolean
        Dim _Rx As FoodPrescription = RetrieveFoodPrescription(FDTU)
        Dim _Details = _Rx.GetFoodPrescriptionDetails
        Dim _Medicaid = From _Detail In _Details
                        Where _Detail.ctAlternateFundingSouceID = Framework.Enums.AlternativeFundingSource.Medicaid
                        Select _Detail
        Return _Medicaid.Count <> 0
    End Function

End Class
