' Holds one blood test result (hemoglobin and hematocrit) for an individual, with optional exempt
' and deferred reason lookups. It checks whether the collection date fits the individual's dates
' and whether the values fall under anemia cutoffs. Those cutoffs come from
' GetAnemiaCutOffForContact, which picks a row of the shared AnemiaCutOff list by age and WIC
' category, and for women also by gestation weeks and cigarette counts, then adds the clinic's
' altitude adjustment. The threshold properties read a cutoff cached on first use through CutOff,
' while the Get...AboveThreshold functions compute a fresh one from the individual and family
' passed in. Loading, saving and audit lookups are handed to the certification data service.
Imports Tormevo.Model.Data
Imports System.Runtime.Serialization

''' <summary>
''' Serialized as a data contract: the two values and the two reason IDs are data members, while the
''' reason objects and the cached cutoff are not, so the receiving side rebuilds them from the IDs
''' and its current configuration.
''' </summary>
<DataContract()> Public Class BloodworkContact
    Inherits BioChemicalContact

#Region " Properties "

    '==============================================================================================================
    ' Hemoglobin
    '==============================================================================================================
    <DataMember()> Public Property Hemoglobin As Decimal?

    '==============================================================================================================
    ' Hematocrit
    '==============================================================================================================
    <DataMember()> Public Property Hematocrit As Decimal?

    '==============================================================================================================
    '  Exempt Reason
    ' - ExemptReason *references* part of the overall data model, so it should be re-loaded rather than being
    '   marked [DataMember]. It will automatically be reloaded when FK lookup occurs and client objects will
    '   get already-fresh data through the use of the primary cache.
    '==============================================================================================================
    Private m_lkExemptReasonID As Integer?
    ''' <summary>
    ''' Backing ID for ExemptReason; this ID, not the object, is what gets serialized and copied,
    ''' and the object is resolved from it on demand.
    ''' </summary>
    <DataMember()> Public Property lkExemptReasonID As Integer?
        Get
            Return m_lkExemptReasonID
        End Get
        Set(ByVal value As Integer?)
            m_lkExemptReasonID = value
        End Set
    End Property

    ''' <summary>
    ''' Cache for the resolved lookup; it stays Nothing until the getter first runs with an ID set,
    ''' or until the setter assigns it.
    ''' </summary>
    Private m_ExemptReason As Lookup.BloodworkExemptReason = Nothing
    Public Property ExemptReason As Lookup.BloodworkExemptReason
        Get
            ' Resolves only when an ID is present and nothing is cached yet. Single throws if the
            ' configured list holds no entry, or more than one, with that ID, so an unknown ID
            ' surfaces here rather than as Nothing. Assigning lkExemptReasonID alone keeps any
            ' object already cached.
            If m_lkExemptReasonID IsNot Nothing AndAlso m_ExemptReason Is Nothing Then
                m_ExemptReason = (From x In Configuration.Current.BloodworkExemptReasons Where x.ID = lkExemptReasonID).Single
            End If
            Return m_ExemptReason
        End Get
        Set(ByVal value As Lookup.BloodworkExemptReason)
            m_ExemptReason = value
            ' Keeps the ID in step with the object. CType(Nothing, Integer?) is needed because
            ' If(…, Nothing, value.ID) would otherwise be typed Integer and give 0 instead of an
            ' empty ID, which the getter would then try to resolve.
            m_lkExemptReasonID = If(value Is Nothing, CType(Nothing, Integer?), value.ID)
        End Set
    End Property

    '==============================================================================================================
    '  Deferred Reason
    ' - DeferredReason *references* part of the overall data model, so it should be re-loaded rather than being
    '   marked [DataMember]. It will automatically be reloaded when FK lookup occurs and client objects will
    '   get already-fresh data through the use of the primary cache.
    '==============================================================================================================
    Private m_lkDeferredReasonID As Integer?
    ''' <summary>
    ''' Backing ID for DeferredReason, serialized and copied in place of the object.
    ''' </summary>
    <DataMember()> Public Property lkDeferredReasonID As Integer?
        Get
            Return m_lkDeferredReasonID
        End Get
        Set(ByVal value As Integer?)
            m_lkDeferredReasonID = value
        End Set
    End Property

    Private m_DeferredReason As Lookup.BloodworkDeferredReason = Nothing
    Public Property DeferredReason As Lookup.BloodworkDeferredReason
        Get
            ' Same lazy pattern as ExemptReason: resolved from
            ' Configuration.Current.BloodworkDeferredReasons by ID, and Single throws when the ID
            ' matches no entry or several.
            If m_lkDeferredReasonID IsNot Nothing AndAlso m_DeferredReason Is Nothing Then
                m_DeferredReason = (From x In Configuration.Current.BloodworkDeferredReasons Where x.ID = lkDeferredReasonID).Single
            End If
            Return m_DeferredReason
        End Get
        Set(ByVal value As Lookup.BloodworkDeferredReason)
            m_DeferredReason = value
            ' Clearing the reason to Nothing also clears the ID, so the getter will not re-resolve
            ' an old value.
            m_lkDeferredReasonID = If(value Is Nothing, CType(Nothing, Integer?), value.ID)
        End Set
    End Property

    ''' <summary>
    ''' This function validates the Bloodwork date field.
    ''' It checks that the bloodwork date is on or after the individual's Date of Birth
    ''' And also if the Application is for a Pregnant woman then the date must be after the LMP but before EDD.
    ''' And if the application is for Postpartum woman then the date must be after the delivery date
    ''' And for a child, the bloodwork must have been obtained at 9 months of age or older.
    ''' Moved from BloodworkContactEditView.vb
    ''' </summary>
    Public Function IsBloodworkDateValid(ByRef ErrorText As String) As Boolean
        ' Checks run in order and stop at the first failure, leaving its message in ErrorText:
        ' date of birth, then the pregnancy or postpartum window for a woman, then the nine-month
        ' rule for a category C child. A missing CollectedDate skips every date comparison, so an
        ' undated contact passes unless the child rule falls back to ContactDate. Individual must
        ' be set, since it is dereferenced at once.
        Dim currentIndividual As Individual = Me.Individual
        Dim bloodworkDate As DateTime? = Me.CollectedDate

        Dim aWoman As Woman = Nothing
        Dim aChild As Child = Nothing

        ' At most one of aWoman and aChild is set; an individual that is neither a woman nor a
        ' child gets only the birth date check and then returns True.
        If currentIndividual.IsWoman() Then
            aWoman = CType(currentIndividual, Model.Woman)
        ElseIf currentIndividual.IsChild Then
            aChild = CType(currentIndividual, Model.Child)
        End If
        ' Cleared before any check, so a caller reusing the same variable never sees a stale
        ' message on success.
        ErrorText = String.Empty

        'Bloodwork Date Needs to be on or after DOB
        If bloodworkDate IsNot Nothing AndAlso (DateDiff(Microsoft.VisualBasic.DateInterval.Day, bloodworkDate.Value, Me.Individual.DateOfBirth) > 0) Then
            ' The check above counts days from the bloodwork date to the birth date, so a positive
            ' result means birth came later. Bloodwork on March 1 with birth on March 3 gives 2
            ' and fails; the same day gives 0 and passes. Any individual that is not a woman gets
            ' the child wording.
            If aWoman IsNot Nothing Then
                ErrorText = "Bloodwork Date must be on or after the woman's Date of Birth."
            Else
                ErrorText = "Bloodwork Date must be on or after the child's Date of Birth."
            End If
            Return False
        End If

        If aWoman IsNot Nothing Then
            ' A woman with no Application or no Pregnancy skips the window checks entirely.
            If aWoman.Application IsNot Nothing Then
                Dim currentPregnancy As Pregnancy = aWoman.Application.Pregnancy
                If currentPregnancy IsNot Nothing Then
                    ' Categories N and B are checked against the delivery date, and P against LMP
                    ' and LatestEDD; any other category gets no window check.
                    If aWoman.WicCategory = Model.WicCategory.N OrElse aWoman.WicCategory = Model.WicCategory.B Then
                        ' Only a date strictly earlier than delivery fails, so bloodwork on the
                        ' delivery day itself passes; an unknown delivery date also passes.
                        If bloodworkDate IsNot Nothing AndAlso currentPregnancy.DeliveryDate IsNot Nothing AndAlso (bloodworkDate < currentPregnancy.DeliveryDate.Value) Then
                            ErrorText = "The date of bloodwork must be on or after the date of delivery for postpartum woman."
                            Return False
                        End If
                    ElseIf aWoman.WicCategory = Model.WicCategory.P Then
                        ' Each end of the window is checked only when known, and both ends are
                        ' inclusive. With LMP January 10 and LatestEDD October 17, bloodwork on
                        ' either of those days passes and January 9 fails.
                        If (bloodworkDate IsNot Nothing AndAlso currentPregnancy.LMP IsNot Nothing AndAlso bloodworkDate.Value < currentPregnancy.LMP.Value) OrElse (bloodworkDate IsNot Nothing AndAlso currentPregnancy.LatestEDD IsNot Nothing AndAlso bloodworkDate.Value > currentPregnancy.LatestEDD.Value) Then
                            ErrorText = "The date of bloodwork must be between Last Menstrual Period (LMP) and Expected Date of Delivery (EDD) for pregnant woman."
                            Return False
                        End If
                    End If
                End If
            End If
        End If

        'The defer and exempt reason should appear for any child over 9 months old but less than 12 months, unless there is already another blood work result in the certification that was used to certify the child so it can't go over 1 year unless there is a new result.
        If aChild IsNot Nothing Then
            ' Only category C children are checked; other child categories pass here.
            If aChild.WicCategory = WicCategory.C Then
                If bloodworkDate IsNot Nothing Then
                    ' Age is measured at the collection date: an AgeInMonths of 8 fails and 9 or
                    ' more passes. No upper age limit is applied here.
                    Dim ageinmonths As Integer = New Model.Age(aChild.DateOfBirth, bloodworkDate.Value).AgeInMonths()
                    If ageinmonths < 9 Then
                        ErrorText = "The date of bloodwork obtained during infancy can be used for the one year subsequent certification for the child only if obtained from 9-12 months of age."
                        Return False
                    End If
                ElseIf lkDeferredReasonID IsNot Nothing OrElse lkExemptReasonID IsNot Nothing Then
                    ' With no collection date, a deferred or exempt reason still ties the record
                    ' to the child's age, so the age at ContactDate is held to the same 9-month
                    ' floor. With neither a date nor a reason, the check is skipped.
                    Dim ageinmonths As Integer = New Model.Age(aChild.DateOfBirth, Me.ContactDate).AgeInMonths()
                    If ageinmonths < 9 Then
                        ErrorText = "The date of bloodwork obtained during infancy can be used for the one year subsequent certification for the child only if obtained from 9-12 months of age."
                        Return False
                    End If
                End If
            End If
        End If
        Return True
    End Function

#End Region

    ''' <summary>
    ''' Shared, writable fields: reassigning one changes the value for every instance in the
    ''' process. Each pair gives a minimum and a maximum for the matching measurement.
    ''' </summary>
    Public Shared HemoglobinMaxValue As Decimal = 23.9D
    Public Shared HemoglobinMinValue As Decimal = 6

    Public Shared HematocritMaxValue As Decimal = 71.9D
    Public Shared HematocritMinValue As Decimal = 18

    ''' <summary>
    ''' A second upper value for each measurement, lower than the maximums above: 18 against 23.9
    ''' for hemoglobin, and 47 against 71.9 for hematocrit.
    ''' </summary>
    Public Shared HemoglobinMaxValueForRemark As Decimal = 18
    Public Shared HematocritMaxValueForRemark As Decimal = 47

#Region " Copy "

    ''' <summary>
    ''' Builds a new instance field by field across the base, staff contact and bloodwork layers.
    ''' Only the reason IDs are copied, so the copy resolves the reason objects on first read. The
    ''' cached cutoff is not carried over and is recomputed from the copy's Individual on first
    ''' access.
    ''' </summary>
    Public Function Copy() As BloodworkContact
        Dim NewCopy As New BloodworkContact

        With NewCopy

            '==============================================================================================================
            ' Base class data...
            '==============================================================================================================
            .ID = Me.ID
            .ContactStaffAppUserID = Me.ContactStaffAppUserID
            .ContactDate = Me.ContactDate
            .IsLockedAfterCertification = Me.IsLockedAfterCertification
            .CreatedByAppUserID = Me.CreatedByAppUserID
            .CreatedDate = Me.CreatedDate
            .LastModifiedByAppUserID = Me.LastModifiedByAppUserID
            .LastModifiedDate = Me.LastModifiedDate

            '==============================================================================================================
            ' StaffContact data...
            '==============================================================================================================
            .IndividualID = Me.IndividualID
            ' The copy refers to the same Individual object, so its CutOff is computed from that
            ' individual and its family.
            .Individual = Me.Individual
            .CollectedByAppUserID = Me.CollectedByAppUserID
            .CollectedDate = Me.CollectedDate
            .CommentThreadID = Me.CommentThreadID
            .lkBioChemicalReferralSourceID = Me.lkBioChemicalReferralSourceID

            '==============================================================================================================
            ' BloodworkContact data...
            '==============================================================================================================
            .Hemoglobin = Me.Hemoglobin
            .Hematocrit = Me.Hematocrit
            .lkExemptReasonID = Me.lkExemptReasonID
            .lkDeferredReasonID = Me.lkDeferredReasonID


            ' When this instance has no ScannedDocuments collection, the copy's collection is left
            ' as the constructor made it.
            If Me.ScannedDocuments IsNot Nothing Then
                For Each itm In Me.ScannedDocuments
                    .ScannedDocuments.Add(itm)
                Next
            End If

        End With

        Return NewCopy
    End Function

#End Region

    '==============================================================================================================
    ' GetHemoglobinAboveThreshold()
    '       Returns Boolean if the bloodworkcontact hemoglobin is valid based on the lookup Anemia Cutoff
    '       Refer to Altitude Adjustment for clarification on Cutoff
    '==============================================================================================================
    Public Function GetHemoglobinAboveThreshold(ByVal Individual As Individual, ByVal Family As Family) As Boolean

        ' Computes a fresh cutoff from the arguments on every call instead of using the cached
        ' CutOff. A value strictly below the adjusted threshold gives False; an equal value, a
        ' missing Hemoglobin or a missing cutoff all give True. Example: threshold 11 plus an
        ' altitude adjustment of 0.5 gives 11.5, so 11.4 returns False and 11.5 returns True.
        Dim ReturnBool As Boolean = False
        Dim cut As Lookup.AnemiaCutOff = GetAnemiaCutOffForContact(Individual, Family.Clinic)
        If cut IsNot Nothing AndAlso Hemoglobin IsNot Nothing AndAlso Hemoglobin < cut.HemoglobinThreshold Then
            ReturnBool = False
        Else
            ReturnBool = True
        End If
        Return ReturnBool

    End Function

    '==============================================================================================================
    ' GetHematocritAboveThreshold()
    '       Returns Boolean if the bloodworkcontact hematocrit is valid based on the lookup Anemia Cutoff
    '       Refer to Altitude Adjustment for clarification on Cutoff
    '==============================================================================================================
    Public Function GetHematocritAboveThreshold(ByVal Individual As Individual, ByVal Family As Family) As Boolean

        ' Same rule as GetHemoglobinAboveThreshold, applied to Hematocrit and HematocritThreshold.
        Dim ReturnBool As Boolean = False
        Dim cut As Lookup.AnemiaCutOff = GetAnemiaCutOffForContact(Individual, Family.Clinic)
        If cut IsNot Nothing AndAlso Hematocrit IsNot Nothing AndAlso Hematocrit < cut.HematocritThreshold Then
            ReturnBool = False
        Else
            ReturnBool = True
        End If
        Return ReturnBool

    End Function

#Region " New "
    ''' <summary>
    ''' Reads the cached CutOff, so the first read of any threshold property fixes the cutoff for
    ''' all later reads on this instance. Here a value equal to the threshold counts as above,
    ''' unlike the high-risk properties.
    ''' </summary>
    Public ReadOnly Property IsHemoglobinAboveThreshold As Boolean
        Get
            Dim retVal As Boolean = False
            If CutOff IsNot Nothing AndAlso Hemoglobin IsNot Nothing AndAlso Hemoglobin < CutOff.HemoglobinThreshold Then
                retVal = False
            Else
                retVal = True
            End If
            Return retVal
        End Get
    End Property

    ''' <summary>
    ''' Same strict-below rule as IsHemoglobinAboveThreshold, applied to Hematocrit; a missing value
    ''' gives True.
    ''' </summary>
    Public ReadOnly Property IsHematocritAboveThreshold As Boolean
        Get
            Dim retVal As Boolean = False
            If CutOff IsNot Nothing AndAlso Hematocrit IsNot Nothing AndAlso Hematocrit < CutOff.HematocritThreshold Then
                retVal = False
            Else
                retVal = True
            End If
            Return retVal
        End Get
    End Property

    ' New properties for high risk values
    Public ReadOnly Property IsHemoglobinAboveHighRiskThreshold As Boolean
        Get
            ' The high-risk test uses <=, so a value exactly at HighRiskHemoglobinThreshold is
            ' reported as not above. With a high-risk threshold of 10 and no altitude adjustment,
            ' 10.0 gives False and 10.1 gives True. A missing Hemoglobin gives True.
            Dim retVal As Boolean = False
            If CutOff IsNot Nothing AndAlso Hemoglobin IsNot Nothing AndAlso Hemoglobin <= CutOff.HighRiskHemoglobinThreshold Then
                retVal = False
            Else
                retVal = True
            End If
            Return retVal
        End Get
    End Property

    ''' <summary>
    ''' Same &lt;= rule, checked against HighRiskHematocritThreshold.
    ''' </summary>
    Public ReadOnly Property IsHematocritAboveHighRiskThreshold As Boolean
        Get
            Dim retVal As Boolean = False
            If CutOff IsNot Nothing AndAlso Hematocrit IsNot Nothing AndAlso Hematocrit <= CutOff.HighRiskHematocritThreshold Then
                retVal = False
            Else
                retVal = True
            End If
            Return retVal
        End Get
    End Property
#End Region

#Region "Security "

    ''' <summary>
    ''' Filled once by the CutOff getter and never cleared, so later changes to the individual,
    ''' pregnancy or clinic do not alter it on this instance.
    ''' </summary>
    Private _cutOff As Lookup.AnemiaCutOff

    ''' <summary>
    ''' Requires Individual and its Family to be set; both are read on every access, even when the
    ''' cached value is returned.
    ''' </summary>
    Public ReadOnly Property CutOff As Lookup.AnemiaCutOff
        Get
            Dim currentIndividual As Individual
            Dim Family As Family
            currentIndividual = Me.Individual
            Family = currentIndividual.Family
            If (_cutOff Is Nothing) Then
                _cutOff = GetAnemiaCutOffForContact(currentIndividual, Family.Clinic)
            End If

            Return _cutOff
        End Get

    End Property


#End Region


    '==============================================================================================================
    ' Tormevo.Model.Lookup.AnemiaCutOff - Refactored to be based on clinic, age, category
    '       Returns a single AnemiaCutOff from the CutOff Table after complex logic to get the proper cutoff
    '==============================================================================================================
    Private Function GetAnemiaCutOffForContact(ByVal Individual As Individual, ByVal Clinic As Model.Clinic) As Lookup.AnemiaCutOff

        ' set minimum values as a cutoff...if users do not set up data for any of the following
        Dim CutOff As Model.Lookup.AnemiaCutOff = Nothing
        ' Built from the date of birth alone, unlike the two-date Age used in
        ' IsBloodworkDateValid; its AgeInMonths is matched against each row's RiskAgeCategory
        ' band.
        Dim Age As New Age(Individual.DateOfBirth)
        Dim Pregnancy As Pregnancy = Nothing
        Dim WicCategoryCode As WicCategory
        Dim aWoman As Woman
        Dim aChild As Child

        ' Retrieve the anemia adjustment based on the current region of the individual via clinic
        Dim AnemiaAdjustment As Lookup.AltitudeBloodWorkAdjustment = _
            (From _Item As Lookup.AltitudeBloodWorkAdjustment In Lookup.AltitudeBloodWorkAdjustment.AltitudeBloodWorkAdjustments _
             Where _Item.ID = Clinic.AltitudeBloodWorkAdjustmentID).FirstOrDefault()
        ' When no adjustment row matches the clinic's ID, a zero adjustment is used, so the
        ' additions below leave the thresholds unchanged.
        If AnemiaAdjustment Is Nothing Then
            AnemiaAdjustment = New Lookup.AltitudeBloodWorkAdjustment With {.HematocritThreshold = 0, .HemoglobinThreshold = 0}
        End If

        ' Get information on the user's category code...we'll use this below
        WicCategoryCode = Individual.GetWICCategory
        If Not Individual Is Nothing Then
            If Individual.IsChild Then
                aChild = CType(Individual, Child)
            ElseIf Individual.IsWoman Then
                aWoman = CType(Individual, Woman)
                ' A woman with no Application is treated as having no pregnancy.
                If aWoman.Application IsNot Nothing Then Pregnancy = aWoman.Application.Pregnancy
            End If
        End If
        ' The WIC category enum value minus one indexes Configuration.Current.WICCategories, so
        ' that list's order must match the enum numbering starting at 1. Application holds the
        ' category entry whose CategoryCode and ID drive every lookup below.
        Dim Application = Configuration.Current.WICCategories(WicCategoryCode - 1)

        ' WOMEN
        If (Individual.IsWoman) Then
            ' Without a pregnancy no row is searched, and a woman falls through to the zero cutoff
            ' plus the altitude adjustment.
            If Pregnancy IsNot Nothing AndAlso AnemiaAdjustment IsNot Nothing Then

                ' CASE FOR PREGNANT
                Select Case Application.CategoryCode
                    ' P lookups match the age band, the gestation week band, the trimester's
                    ' cigarette count and the category; a Nothing count is matched as 0. When
                    ' ranges overlap, FirstOrDefault returns the first row in list order.
                    Case "P"
                        If Pregnancy.LMP IsNot Nothing Then

                            ' Gestation is measured in whole 7-day spans from LMP to the
                            ' collection date, or to today when no collection date is set.
                            ' Math.Abs turns an LMP in the future into a positive count.
                            Dim GestationWeeks As Integer = CInt(Math.Abs(DateDiff(Microsoft.VisualBasic.DateInterval.Day, Pregnancy.LMP.Value, If(Me.CollectedDate, TormevoDate.Today).Date) \ 7))

                            ' Bands are 28 or more weeks (last trimester smoking), 15 to 27
                            ' (second trimester) and 1 to 14 (first trimester). A count of 0,
                            ' with LMP fewer than 7 days earlier, matches no band, so no lookup runs
                            ' and the zero fallback below applies.
                            If GestationWeeks > 27 Then
                                ' Example: an LMP 200 days before collection gives 200 \ 7 = 28
                                ' weeks and lands here, using CigaretteLastTrimester. An LMP 100
                                ' days earlier gives 14 weeks, which falls to the first-trimester
                                ' branch because 14 is not above 14.
                                If Pregnancy.CigaretteLastTrimester IsNot Nothing Then
                                    CutOff = (From _Item As Lookup.AnemiaCutOff In Lookup.AnemiaCutOff.AnemiaCutOffs Where _
                                                _Item.RiskAgeCategory.LowValue <= Age.AgeInMonths AndAlso _
                                                _Item.RiskAgeCategory.HighValue >= Age.AgeInMonths AndAlso _
                                                _Item.WeeksInGestationLowValue <= GestationWeeks AndAlso _
                                                _Item.WeeksInGestationHighValue >= GestationWeeks AndAlso _
                                                (_Item.CigaretteLowValue <= Pregnancy.CigaretteLastTrimester AndAlso _
                                                _Item.CigaretteHighValue >= Pregnancy.CigaretteLastTrimester) _
                                                AndAlso _Item.WICCategory.ID = Application.ID).FirstOrDefault()
                                    If CutOff IsNot Nothing Then
                                        ' The copy is taken before the altitude additions below
                                        ' modify the returned object's thresholds.
                                        CutOff = CutOff.ShallowCopy()
                                    End If
                                Else
                                    CutOff = (From _Item As Lookup.AnemiaCutOff In Lookup.AnemiaCutOff.AnemiaCutOffs Where _
                                                _Item.RiskAgeCategory.LowValue <= Age.AgeInMonths AndAlso _
                                                _Item.RiskAgeCategory.HighValue >= Age.AgeInMonths AndAlso _
                                                _Item.WeeksInGestationLowValue <= GestationWeeks AndAlso _
                                                _Item.WeeksInGestationHighValue >= GestationWeeks AndAlso _
                                                _Item.CigaretteLowValue <= 0 AndAlso _
                                                _Item.CigaretteHighValue >= 0 AndAlso _
                                                _Item.WICCategory.ID = Application.ID).FirstOrDefault()
                                    If CutOff IsNot Nothing Then
                                        CutOff = CutOff.ShallowCopy()
                                    End If
                                End If
                            ElseIf GestationWeeks > 14 Then
                                ' 15 to 27 weeks; for example 105 days gives exactly 15 and lands
                                ' here.
                                If Pregnancy.CigarettePrenatalSecondTrimester IsNot Nothing Then
                                    CutOff = (From _Item As Lookup.AnemiaCutOff In Lookup.AnemiaCutOff.AnemiaCutOffs Where _
                                                _Item.RiskAgeCategory.LowValue <= Age.AgeInMonths AndAlso _
                                                _Item.RiskAgeCategory.HighValue >= Age.AgeInMonths AndAlso _
                                                _Item.WeeksInGestationLowValue <= GestationWeeks AndAlso _
                                                _Item.WeeksInGestationHighValue >= GestationWeeks AndAlso _
                                                (_Item.CigaretteLowValue <= Pregnancy.CigarettePrenatalSecondTrimester AndAlso _
                                                _Item.CigaretteHighValue >= Pregnancy.CigarettePrenatalSecondTrimester) _
                                                AndAlso _Item.WICCategory.ID = Application.ID).FirstOrDefault()
                                    If CutOff IsNot Nothing Then
                                        CutOff = CutOff.ShallowCopy
                                    End If
                                Else
                                    CutOff = (From _Item As Lookup.AnemiaCutOff In Lookup.AnemiaCutOff.AnemiaCutOffs Where _
                                              _Item.RiskAgeCategory.LowValue <= Age.AgeInMonths AndAlso _
                                              _Item.RiskAgeCategory.HighValue >= Age.AgeInMonths AndAlso _
                                              _Item.WeeksInGestationLowValue <= GestationWeeks AndAlso _
                                              _Item.WeeksInGestationHighValue >= GestationWeeks AndAlso _
                                              _Item.CigaretteLowValue <= 0 AndAlso _
                                              _Item.CigaretteHighValue >= 0 AndAlso _
                                              _Item.WICCategory.ID = Application.ID).FirstOrDefault()
                                    If CutOff IsNot Nothing Then
                                        CutOff = CutOff.ShallowCopy
                                    End If
                                End If
                            ElseIf GestationWeeks > 0 Then
                                If Pregnancy.CigarettePrenatalFirstTrimester IsNot Nothing Then
                                    CutOff = (From _Item As Lookup.AnemiaCutOff In Lookup.AnemiaCutOff.AnemiaCutOffs Where _
                                                _Item.RiskAgeCategory.LowValue <= Age.AgeInMonths AndAlso _
                                                _Item.RiskAgeCategory.HighValue >= Age.AgeInMonths AndAlso _
                                                _Item.WeeksInGestationLowValue <= GestationWeeks AndAlso _
                                                _Item.WeeksInGestationHighValue >= GestationWeeks AndAlso _
                                                (_Item.CigaretteLowValue <= Pregnancy.CigarettePrenatalFirstTrimester AndAlso _
                                                _Item.CigaretteHighValue >= Pregnancy.CigarettePrenatalFirstTrimester) _
                                                AndAlso _Item.WICCategory.ID = Application.ID).FirstOrDefault()
                                    If CutOff IsNot Nothing Then
                                        CutOff = CutOff.ShallowCopy
                                    End If
                                Else
                                    CutOff = (From _Item As Lookup.AnemiaCutOff In Lookup.AnemiaCutOff.AnemiaCutOffs Where _
                                              _Item.RiskAgeCategory.LowValue <= Age.AgeInMonths AndAlso _
                                              _Item.RiskAgeCategory.HighValue >= Age.AgeInMonths AndAlso _
                                              _Item.WeeksInGestationLowValue <= GestationWeeks AndAlso _
                                              _Item.WeeksInGestationHighValue >= GestationWeeks AndAlso _
                                              _Item.CigaretteLowValue <= 0 AndAlso _
                                              _Item.CigaretteHighValue >= 0 AndAlso _
                                              _Item.WICCategory.ID = Application.ID).FirstOrDefault()
                                    If CutOff IsNot Nothing Then
                                        CutOff = CutOff.ShallowCopy
                                    End If
                                End If
                            End If
                        Else
                            ' With no LMP the gestation band cannot be computed, so fixed values
                            ' are used (11 and 33, high-risk 10 and 30) before the altitude
                            ' adjustment is added.
                            CutOff = New Lookup.AnemiaCutOff With {.HematocritThreshold = 33,
                                                           .HemoglobinThreshold = 11,
                                                           .HighRiskHematocritThreshold = 30,
                                                           .HighRiskHemoglobinThreshold = 10}
                        End If

                    ' Postpartum lookups ignore gestation and filter by age band,
                    ' CigarettePostpartum and category.
                    Case "B", "N"
                        If Pregnancy.CigarettePostpartum IsNot Nothing Then
                            ' When CigarettePostpartum is set, only ages over 96 months are
                            ' searched, in two ranges: above 143 months, and 97 through 143, with
                            ' identical queries. At 96 months or younger no row is looked up, and
                            ' the zero fallback applies.
                            If Age.AgeInMonths > 143 Then
                                CutOff = (From _Item As Lookup.AnemiaCutOff In Lookup.AnemiaCutOff.AnemiaCutOffs Where _
                                            _Item.RiskAgeCategory.LowValue <= Age.AgeInMonths AndAlso _
                                            _Item.RiskAgeCategory.HighValue >= Age.AgeInMonths AndAlso _
                                            _Item.CigaretteLowValue <= Pregnancy.CigarettePostpartum AndAlso _
                                            _Item.CigaretteHighValue >= Pregnancy.CigarettePostpartum AndAlso _
                                            _Item.WICCategory.ID = Application.ID).FirstOrDefault()
                                If CutOff IsNot Nothing Then
                                    CutOff = CutOff.ShallowCopy
                                End If
                            End If
                            If Age.AgeInMonths > 96 AndAlso Age.AgeInMonths < 144 Then
                                CutOff = (From _Item As Lookup.AnemiaCutOff In Lookup.AnemiaCutOff.AnemiaCutOffs Where _
                                            _Item.RiskAgeCategory.LowValue <= Age.AgeInMonths AndAlso _
                                            _Item.RiskAgeCategory.HighValue >= Age.AgeInMonths AndAlso _
                                            _Item.CigaretteLowValue <= Pregnancy.CigarettePostpartum AndAlso _
                                            _Item.CigaretteHighValue >= Pregnancy.CigarettePostpartum AndAlso _
                                            _Item.WICCategory.ID = Application.ID).FirstOrDefault()
                                If CutOff IsNot Nothing Then
                                    CutOff = CutOff.ShallowCopy
                                End If
                            End If
                        Else
                            ' With no postpartum count, the row's cigarette band must contain 0,
                            ' and only the row's own age band limits the match.
                            CutOff = (From _Item As Lookup.AnemiaCutOff In Lookup.AnemiaCutOff.AnemiaCutOffs Where _
                                            _Item.RiskAgeCategory.LowValue <= Age.AgeInMonths AndAlso _
                                            _Item.RiskAgeCategory.HighValue >= Age.AgeInMonths AndAlso _
                                            _Item.CigaretteLowValue <= 0 AndAlso _
                                            _Item.CigaretteHighValue >= 0 AndAlso _
                                            _Item.WICCategory.ID = Application.ID).FirstOrDefault()
                            If CutOff IsNot Nothing Then
                                CutOff = CutOff.ShallowCopy
                            End If
                        End If
                End Select

            End If

            ' set all to zero...set thresholds to AnemiaAdjustment...set high risk thresholds to AnemiaAdjustment
            If CutOff Is Nothing Then
                ' Reached when no row matched, when the woman has no pregnancy, or when her
                ' category is not P, B or N; the thresholds start at zero, so only the altitude
                ' adjustment remains.
                CutOff = New Lookup.AnemiaCutOff With {.HematocritThreshold = 0,
                                                   .HemoglobinThreshold = 0,
                                                   .HighRiskHematocritThreshold = 0,
                                                   .HighRiskHemoglobinThreshold = 0}
            End If

            ' The adjustment is added to the high-risk thresholds too, so both limits move
            ' together: a row of 11 and 10 with an adjustment of 0.3 becomes 11.3 and 10.3.
            CutOff.HematocritThreshold += AnemiaAdjustment.HematocritThreshold
            CutOff.HemoglobinThreshold += AnemiaAdjustment.HemoglobinThreshold
            CutOff.HighRiskHematocritThreshold += AnemiaAdjustment.HematocritThreshold
            CutOff.HighRiskHemoglobinThreshold += AnemiaAdjustment.HemoglobinThreshold

        End If

        ' CHILDREN
        If Individual.IsChild() Then
            ' The requirement for this code is that it returns 0,0,0,0 (plus the altitude adjustment) if it cannot return a value
            CutOff = (From _Item As Lookup.AnemiaCutOff In Lookup.AnemiaCutOff.AnemiaCutOffs Where _
                        _Item.RiskAgeCategory.LowValue <= Age.AgeInMonths AndAlso _
                        _Item.RiskAgeCategory.HighValue >= Age.AgeInMonths AndAlso _
                        _Item.WICCategory.ID = Application.ID).FirstOrDefault()
            ' Children match only on age band and category, with no gestation or cigarette filter;
            ' the first matching row in list order is used.
            If CutOff IsNot Nothing Then
                CutOff = CutOff.ShallowCopy
            End If

            If CutOff Is Nothing Then
                CutOff = New Lookup.AnemiaCutOff With {.HematocritThreshold = 0, _
                                               .HemoglobinThreshold = 0, _
                                               .HighRiskHematocritThreshold = 0, _
                                               .HighRiskHemoglobinThreshold = 0}
            End If

            ' set thresholds to AnemiaAdjustment...set high risk thresholds to AnemiaAdjustment
            CutOff.HematocritThreshold += AnemiaAdjustment.HematocritThreshold
            ' Same additions as for women, so a child with no matching row is compared only
            ' against the altitude adjustment.
            CutOff.HemoglobinThreshold += AnemiaAdjustment.HemoglobinThreshold
            CutOff.HighRiskHematocritThreshold += AnemiaAdjustment.HematocritThreshold
            CutOff.HighRiskHemoglobinThreshold += AnemiaAdjustment.HemoglobinThreshold

        End If

        ' An individual that is neither a woman nor a child gets Nothing, which every threshold
        ' check treats as above the threshold.
        Return CutOff

    End Function

    '==============================================================================================================
    ' GetAllBloodworkContacts
    '==============================================================================================================
    Public Shared Function GetAllBloodworkContacts(ByVal IndividualID As Integer) As IList(Of BloodworkContact)

        ' Shared: loads every bloodwork contact for the individual through the certification data
        ' service, without using any instance state.
        Dim CertificationDataService As ICertificationDataService = DataServicesFactory.GetCertificationDataService()
        Return CertificationDataService.GetAllBloodworkContacts(IndividualID)

    End Function

    '==============================================================================================================
    '==============================================================================================================
    Public Function GetPreviousBloodworkContacts() As IList(Of BloodworkContact)
        Dim CertificationDataService As ICertificationDataService = DataServicesFactory.GetCertificationDataService()
        ' CollectedDate must be set, since .Value throws InvalidOperationException when it is
        ' Nothing; the service receives this contact's IndividualID and collection date.
        Return CertificationDataService.GetPreviousBloodworkContacts(IndividualID, CollectedDate.Value)
    End Function

    '==============================================================================================================
    ' AddOrUpdateBloodworkContact
    ' Update the Bloodwork Info for the individual and the IDs of its scanned documents
    '==============================================================================================================
    Public Function AddOrUpdateBloodworkContact() As Boolean
        ' Passed to the service and read afterwards as the scanned documents' IDs, matched by
        ' position: the first ID goes to the first document, and so on.
        Dim Hashlist As New List(Of Integer)
        Dim CertificationDataService As ICertificationDataService = DataServicesFactory.GetCertificationDataService()
        Dim NewBloodworkContactID = CertificationDataService.AddOrUpdateBloodworkContact(Me, Me.IndividualID, Hashlist)
        ' A positive ID means success and becomes this contact's ID, so GetBloodworkAuditDetails
        ' can then query it. Zero or a negative value returns False and leaves ID and the document
        ' IDs unchanged.
        If NewBloodworkContactID > 0 Then
            Me.ID = NewBloodworkContactID
            If Hashlist.Count > 0 Then
                ' The loop runs over ScannedDocuments, so Hashlist must hold at least as many IDs
                ' as there are documents.
                For i As Integer = 0 To Me.ScannedDocuments.Count - 1
                    Me.ScannedDocuments(i).ID = Hashlist(i)
                Next

            End If


            Return True
        Else
            Return False
        End If

    End Function

    '==============================================================================================================
    ' Get Audit Tuple for On Screen display
    '==============================================================================================================
    Public Function GetBloodworkAuditDetails() As Tuple(Of DateTime, String)
        ' An ID of zero or below marks an unsaved contact, so Nothing is returned without calling
        ' the service.
        If ID > 0 Then
            Dim CertificationDataService As ICertificationDataService = DataServicesFactory.GetCertificationDataService()
            Return CertificationDataService.GetBloodWorkAuditDetails(ID)
        Else
            Return Nothing
        End If


    End Function

End Class
