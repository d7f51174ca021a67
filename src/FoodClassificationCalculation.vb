Imports Tormevo.Framework.Data
Imports System.Web
Imports System.ServiceModel


Partial Public Class FoodClassificationCalculation

    Private m_Individual As Individual
    Private m_IndividualsCertification As Certification
    Public Sub New(ByVal Individual As Individual, ByVal IndividualsCertification As Certification)
        m_Individual = Individual
        m_IndividualsCertification = IndividualsCertification
    End Sub

    ''' <summary>
    ''' Allows this constructor to be used when Determining the Age Category based on the age specified and NOT on the Individual's Current Age Category.
    ''' </summary>
    ''' <param name="Individual"></param>
    ''' <param name="IndividualsCertification"></param>
    ''' <param name="PrescriptionDate"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Individual As Individual, ByVal IndividualsCertification As Certification, ByVal PrescriptionDate As Date)
        Me.New(Individual, IndividualsCertification)
        m_PrescriptionDate = PrescriptionDate
    End Sub

    ''' <summary>
    ''' Constructor is used when processing Prescription Processing(Step1) to determine Formula Given Amount when an Individual Override has been performed.
    ''' </summary>
    ''' <param name="IndividualOverrideID">Individual whose Formula Given Amount has been Overridden via Prescription Processing.</param>
    ''' <param name="OverrideFormulaGivenAmountID">NEW Formula Given Amount which overrides the System Determined Formula Given Amount when performing an Override.</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Individual As Individual, ByVal IndividualsCertification As Certification, IndividualOverrideID As Integer, OverrideFormulaGivenAmountID As Integer)
        ' m_OverrideFormulaGivenAmountID is applied by DetermineFormulaGivenAmountBasedOn
        ' regardless of individual. The individual ID limits the override only in
        ' DetermineFormulaGivenAmountBasedOnInfantPrescription.
        Me.New(Individual, IndividualsCertification)
        m_IndividualOverrideID = IndividualOverrideID
        m_OverrideFormulaGivenAmountID = OverrideFormulaGivenAmountID
    End Sub

    ''' <summary>
    ''' Constructor is used when needing to Determine the Infant's Formula Given Amount based on a Prescription Date which is important to determine the Age Category.
    ''' </summary>
    ''' <param name="Individual"></param>
    ''' <param name="IndividualsCertification"></param>
    ''' <param name="PrescriptionDate"></param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Individual As Individual,
                   ByVal IndividualsCertification As Certification,
                   ByVal PrescriptionDate As Date,
                   ByVal InfantFormulaGivenAmountID As Integer)
        ' The supplied ID is used only for a child whose food WIC category ID is 4. A value of 0
        ' means compute it.
        Me.New(Individual, IndividualsCertification)
        m_PrescriptionDate = PrescriptionDate
        m_InfantFormulaGivenAmountIDProvidedByCallingApplication = InfantFormulaGivenAmountID
    End Sub

    ''' <summary>
    ''' Constructor is used when Certification processing to follow Rally 8266 to determine Formula Given Amount when the Individual's Formula Given Amount Category is NOT If an override for the Individual's Age Participation is valid you should use the OverrideAgeCategoryForOverrideParticipationID property instead.
    ''' </summary>
    ''' <param name="Individual"></param>
    ''' <param name="IndividualsCertification"></param>
    ''' <param name="FormulaPrescribed">Formula Given Amount which overrides the System Determined Formula Given Amount when performing CERTIFICATION PROCESSING (ONLY).</param>
    ''' <remarks></remarks>
    Public Sub New(ByVal Individual As Individual, ByVal IndividualsCertification As Certification, ByVal FormulaPrescribed As List(Of Tuple(Of Integer, Integer)))
        ' This constructor does not chain to the two-argument one, so any field set there must
        ' also be set here.
        m_Individual = Individual
        m_IndividualsCertification = IndividualsCertification
        m_FormulaPrescribedOnNonSavedViewModel = FormulaPrescribed
    End Sub


    Private m_PrescriptionDate As Date?
    ''' <summary>
    ''' If the Date Of Birth was updated and NOT saved yet then you should use this constructor as we want to make sure the FoodAgeCategory is based on the passed new Date Of Birth and NOT the one NOT saved on the Individual Object.
    ''' </summary>
    ''' <param name="GivenDOB"></param>
    ''' <param name="GivenPrescriptionDate">Prescription Date to calculate the age off of which should be a Infants Pregnancy Outcome Date.</param>
    ''' <returns></returns>
    Public Function DetermineAgeCategory(ByVal GivenDOB As Date, ByVal GivenPrescriptionDate As Date) As Lookup.FoodAgeCategory
        'Load the Age object passing in the DateOfBirth and Prescription Date.
        Dim _Age As Age = New Age(GivenDOB, GivenPrescriptionDate)
        'FoodAgeInMonths property is calculated based on the Way Tormevo calculates the Age for Food purposes in a MONTHS format and any Partial months are rounded up.
        'Determine the Age Category which falls within the range of the FoodAgeInMonths and IsActive properties.
        Dim _FoodAgeCategory As Lookup.FoodAgeCategory = (From _Item In Configuration.Current.FoodAgeCategories
                                                          Where _Item.LowValue <= _Age.FoodAgeInMonths AndAlso
                                                                Not _Item.HighValue < _Age.FoodAgeInMonths And
                                                                _Item.IsActive
                                                          Select _Item).SingleOrDefault()
        ' Both bounds are inclusive: with LowValue 6 and HighValue 8, ages 6, 7 and 8 match. The
        ' result is Nothing when no active category spans the age, and SingleOrDefault throws if
        ' two active categories overlap.
        Return _FoodAgeCategory

    End Function
    Private m_OverrideAgeCategoryID As Integer
    ''' <summary>
    ''' Clearing the cache makes the next read recompute. Setting 0 removes the override from then
    ''' on.
    ''' </summary>
    Public WriteOnly Property OverrideAgeCategoryID As Integer
        Set(value As Integer)
            m_OverrideAgeCategoryID = value
            'Void our backing variable so it can re-evaluate once a new override is registered.
            m_FoodAgeCategory = Nothing
        End Set
    End Property
    Private m_FoodAgeCategory As Lookup.FoodAgeCategory
    ''' <summary>
    ''' A Nothing result is not cached, so each read queries again.
    ''' </summary>
    Private ReadOnly Property FoodAgeCategory As Lookup.FoodAgeCategory
        Get
            If m_FoodAgeCategory Is Nothing Then
                m_FoodAgeCategory = DetermineAgeCategory()
            End If
            Return m_FoodAgeCategory
        End Get

    End Property
    ''' <summary>
    ''' Priority is a nonzero override ID, then the age at the prescription date, then the
    ''' individual's stored category. An override ID not in the configuration yields Nothing.
    ''' Calling this also refreshes the cached value.
    ''' </summary>
    Public Function DetermineAgeCategory() As Lookup.FoodAgeCategory
        'Check whether or not there is an override
        If m_OverrideAgeCategoryID <> 0 Then
            m_FoodAgeCategory = (From _Item In Configuration.Current.FoodAgeCategories
                                 Where _Item.ID = m_OverrideAgeCategoryID
                                 Select _Item).SingleOrDefault
        Else

            If Me.m_PrescriptionDate.HasValue Then
                'Load the Age object passing in the DateOfBirth and Prescription Date.
                Dim _Age As Age = New Age(m_Individual.DateOfBirth, Me.m_PrescriptionDate.Value)
                'FoodAgeInMonths property is calculated based on the Way Tormevo calculates the Age for Food purposes in a MONTHS format and any Partial months are rounded up.
                'Determine the Age Category which falls within the range of the FoodAgeInMonths and IsActive properties.
                m_FoodAgeCategory = (From _Item In Configuration.Current.FoodAgeCategories
                                     Where _Item.LowValue <= _Age.FoodAgeInMonths AndAlso
                                         Not _Item.HighValue < _Age.FoodAgeInMonths And
                                         _Item.IsActive
                                     Select _Item).SingleOrDefault()
            Else
                m_FoodAgeCategory = m_Individual.FoodAgeCategory
            End If

        End If

        Return m_FoodAgeCategory

    End Function
    Private m_WicCategory As Lookup.WICCategory
    Private ReadOnly Property FoodWicCategory As Lookup.WICCategory
        Get
            If m_WicCategory Is Nothing Then
                DetermineWicCategory()
            End If
            Return m_WicCategory
        End Get
    End Property
    ''' <summary>
    ''' Just like the Food Age Category there is a variation on how WIC Categories are determined for Food Classification.  This function Determines in a similar way an Infants WIC Category to factor in their age.  WIC Category should only vary for Infants if they are over 12 months, otherwise it should match what is on the Individual.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DetermineWicCategory() As Tormevo.Model.Lookup.WICCategory

        'Get the Individual's Actual WIC Category using existing function ( Not using this FoodWicCategory property is important to avoid recursion )
        Dim _eWICCategory As WicCategory = m_Individual.GetWICCategory()

        If m_Individual.IsChild Then

            'Only if transitioning from an INFANT do we need to check for age to change their WicCategory to Children
            If _eWICCategory = WicCategory.I _
               AndAlso m_PrescriptionDate.HasValue _
            Then

                Dim _AgeCalculation As Age = New Age(m_Individual.DateOfBirth, m_PrescriptionDate.Value)
                'If an Infant goes from being < 12 months to > 12 months and NOT in WLA (no numbers) then their WIC Category should be changed to Children.
                If _AgeCalculation.FoodAgeInMonths > 11 Then

                    _eWICCategory = WicCategory.C

                End If

            End If

        Else

            'Individual is a Woman in which case we receive back the Individual's WIC Category so nothing else is needed to be done at this time.

        End If

        ' Matching is by CategoryCode against the enum member name, so configured codes must equal
        ' those names. The result is Nothing when none match.
        m_WicCategory = (From _Item In Configuration.Current.WICCategories
                         Where _Item.CategoryCode.Equals(_eWICCategory.ToString())
                        ).SingleOrDefault
        Return m_WicCategory

    End Function
    ''' <summary>
    ''' Age and WIC categories are resolved before formula determination, because the child branch
    ''' reads FoodWicCategory and FoodAgeCategory.
    ''' </summary>
    Public Function GetFoodClassification() As FoodClassification

        'Determine the Age Category just incase it has been changed prior to calling this function.
        If m_FoodAgeCategory Is Nothing Then
            DetermineAgeCategory()
        End If
        'Determine the WIC Category just incase it has been changed prior to calling this function.
        If m_WicCategory Is Nothing Then
            DetermineWicCategory()
        End If

        'Determine Mother Of Multiples and Formula Given Amount as it is Required to perform proper logic.
        DetermineMotherOfMultiplesAndFormulaGivenAmount(m_Individual, m_IndividualsCertification)

        'We have to take care of the possibility of having an Individual's Food Classification NOT to exist so we can still Prescribe to Unclassified Individuals.
        If m_FoodAgeCategory Is Nothing Then
            ' The placeholder with ID 0 is cached, so later reads of FoodAgeCategory return it and
            ' do not recompute.
            m_FoodAgeCategory = New Lookup.FoodAgeCategory With {.ID = 0}
        End If
        ' m_WicCategory must have matched a configured code, because its ID is read directly.
        Return DataServicesFactory.GetFoodDataService.GetFoodClassification(Me.m_WicCategory.ID, Me.m_FoodAgeCategory.ID, m_FormulaGivenAmount, m_MotherOfMultiples)

    End Function
    ''' <summary>
    ''' This recomputes on every call, so repeated calls reflect any override set in between.
    ''' </summary>
    Public Function GetFormulaGivenAmount() As Lookup.FormulaGivenAmount

        'Make sure to DetermineMotherOfMultiplesAndFormulaGivenAmount() in case it has not ran yet as without it you can't get the correct Formula Given Amount.
        'NOTE: This helps take care of possible recursion issues from the old design.
        DetermineMotherOfMultiplesAndFormulaGivenAmount(m_Individual, m_IndividualsCertification)
        ' Returns Nothing when no configured entry has this ID.
        Return Configuration.Current.FormulaGivenAmount.Where(Function(_fga) _fga.ID = m_FormulaGivenAmount).SingleOrDefault

    End Function

    Private m_IndividualOverrideID As Integer
    Private m_OverrideFormulaGivenAmountID As Integer
    Private m_MotherOfMultiples As Boolean
    Private m_FormulaGivenAmount As FormulaGivenAmountEnum
    ''' <summary>
    ''' This is assigned only on the prenatal dyad path, and other paths leave the earlier value.
    ''' </summary>
    Private m_YoungestDyadLinkedDateOfBirth As Date?
    ''' <summary>
    ''' A quick Read Only property used during certification to assign certain properties to the Certification even if they have collapsed from display.
    ''' </summary>
    ''' <value>Youngest linked child of a pregnancy</value>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public ReadOnly Property YoungestDyadLinkedDateOfBirth As Date?
        Get
            Return m_YoungestDyadLinkedDateOfBirth
        End Get
    End Property

    ''' <summary>
    ''' This variable is populated to allow us to determine the number of ounces of formula based on the amount reported in the most recent BF Contact when an Individual's Formula Given Amount is INLINE with PBLT-50 and PBOV-50.  
    ''' *This variable is REQUIRED and should be populated based on prior information.  If it is NOT populated then Zero is passed for the ounce calculations.  Otherwise if so far prior information was NOT captured you will have Individuals which ARE PBLT-50 or PBMT-50 which should have food in the same manner as a FBF Individual.
    ''' </summary>
    ''' <remarks></remarks>
    Public Function DetermineNumberOfOuncesOfFormulaAMonthBasedOnAmountReportedOnMostRecentBFContact(ByVal ForIndividualID As Integer, ByVal IsWoman As Boolean) As Integer

        ' The result is ounces a month. The 2000 returned for a non-breastfeeding individual is
        ' above every half-FNB value in DetermineOneHalfOfFNB, so it never lands in the PBF<50
        ' band.
        Dim _FormulaGivenOunces As Integer = 0
        'Determine if this is a Woman or Infant and feed the IndividualID into the correct parameter.
        Dim _BFContact As BreastFeedingContact = Nothing
        If IsWoman Then
            'Get the BF Contact from a Woman
            _BFContact = DataServicesFactory.GetCertificationDataService.GetBreastfeedingContactForWoman(ForIndividualID)
        Else
            'Get the BF Contact from a Infant
            _BFContact = DataServicesFactory.GetCertificationDataService.GetBreastfeedingContactForChild(ForIndividualID)
        End If
        If _BFContact Is Nothing Then
            'In a situation where the Individual has NO Breastfeeding Contacts we still have to specify a Number of Ounces a Month BUT it can be reasonably assumed an individual who has NO information filled out on a BF Contact will be fed enough Food as a BF Mother would be FBF (Considered less then FNB in terms of food needed) so we can reasonably assume begin the NumberOfOuncesFed value requires to be set to Zero to classify or debunking over fed them potentially.
            'NOTE: We should NOT be getting to this situation as they should have gone through an Automated Contact process which would have them fill this out minimally.
            Return 0
        End If

        'Check if the Individual is not breastfeeding as we are feeding them formula.
        If _BFContact.IsBreastfeeding = False Then
            'Individual is FFBF so have them considered FFBF which is AT the FNB, and we should give them the full amount.
            'Note: An FFBF Individual should NOT even get to this point as they should be getting the FBF Food Fully Breastfed Food Package which will be classified in a different area.
            Return 2000
        End If

        If (_BFContact.IsGivingFormula = False) Then
            'There are no additional ounces to be given.  Just go with the current breastfeeding amount.
            Return 0
        End If


        If _BFContact.FormulaAmountInOunces Is Nothing Then
            'Return 0 since we don't have any information on the amount of ounces given on a Individuals BF Contact.  NOTE: We should NOT be getting to this situation as they should have gone through an Automated Contact process which would have them fill this out minimally.
            Return 0
        End If

        'Return the amount of ounces the Individual is being Fed.  
        'NOTE: _BFContact.FormulaAmountInOunces is in an OZ per day format.
        _FormulaGivenOunces = CDec(_BFContact.FormulaAmountInOunces) * 30
        Return _FormulaGivenOunces

    End Function

    Public Shared Function GetFoodClassification(ByVal WicCategoryID As Integer,
                   ByVal FoodAgeCategoryID As Integer,
                   ByVal FormulaGivenAmountID As Integer,
                   ByVal IsMotherOfMultiples As Boolean) As FoodClassification

        Return DataServicesFactory.GetFoodDataService.GetFoodClassification(WicCategoryID, FoodAgeCategoryID, FormulaGivenAmountID, IsMotherOfMultiples)

    End Function

    ''' <summary>
    ''' Get a List of All FoodClassifications for an Age Category.
    ''' </summary>
    ''' <param name="WicCategoryID"></param>
    ''' <param name="FormulaGivenAmountID"></param>
    ''' <param name="IsMotherOfMultiples"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetFoodClassifications(ByVal WicCategoryID As Integer,
                   ByVal FormulaGivenAmountID As Integer,
                   ByVal IsMotherOfMultiples As Boolean) As IList(Of FoodClassification)

        Return DataServicesFactory.GetFoodDataService.GetFoodClassifications(WicCategoryID, FormulaGivenAmountID, IsMotherOfMultiples)

    End Function
    Private Function DetermineFormulaGivenAmountBasedonBFContact(ByVal ForIndividualID As Integer, ByVal IsWoman As Boolean, DateOfDelivery As Date) As Lookup.FormulaGivenAmount

        Dim _NumberOfOuncesAMonth As Integer
        Dim _IsFullyFormulaFed As Boolean = False
        Dim _AgeCalculation As Age

        'Determine if this is a Woman or Infant and feed the IndividualID into the correct parameter.
        Dim _BFContact As BreastFeedingContact = Nothing
        If IsWoman Then
            'Get the BF Contact from a Woman
            _BFContact = DataServicesFactory.GetCertificationDataService.GetBreastfeedingContactForWoman(ForIndividualID)
        Else
            'Get the BF Contact from a Infant
            _BFContact = DataServicesFactory.GetCertificationDataService.GetBreastfeedingContactForChild(ForIndividualID)
        End If

        If _BFContact Is Nothing Then
            'If NOTHING EXISTS we are assuming a mother would have at least been BF to a lesser nature.  A constraint of at least 1 Pregnancy Outcome must have the mother answer the Pregnancy Outcome Detail Questions of how was the Baby Given food.
            _NumberOfOuncesAMonth = 0
            _AgeCalculation = New Age(DateOfDelivery, Today)
        Else
            If _BFContact.IsBreastfeeding = False Then
                'Individual is FFBF so have them considered FFBF which is AT the FNB, and we should give them the full amount.
                'NOTE: An FFBF Woman should NOT even get to this point as they should be getting the FBF Food Fully Breastfed Food Package which will be classified in a different area.
                _IsFullyFormulaFed = True
                _AgeCalculation = New Age(DateOfDelivery, _BFContact.ContactDate)
            Else
                If _BFContact.FormulaAmountInOunces Is Nothing Then
                    'Return 0 since we don't have any information on the amount of ounces given on a Individuals BF Contact.  NOTE: We should NOT be getting to this situation as they should have gone through an Automated Contact process which would have them fill this out minimally.
                    _NumberOfOuncesAMonth = 0
                    _AgeCalculation = New Age(DateOfDelivery, _BFContact.ContactDate)
                Else
                    ' IsGivingFormula is not consulted here, so any recorded amount is used.
                    ' Per-day ounces times 30 go into an Integer and round half to even: 0.35 oz a
                    ' day gives 10.5, stored as 10.
                    _NumberOfOuncesAMonth = CDec(_BFContact.FormulaAmountInOunces) * 30
                    _AgeCalculation = New Age(DateOfDelivery, _BFContact.ContactDate)
                End If
            End If
        End If

        ' SingleOrDefault followed by .ID throws if no active category spans the age, and
        ' SingleOrDefault also throws if two categories overlap. The age runs from the delivery
        ' date to the contact date, or to today when there is no contact.
        Dim _FoodAgeCategoryID As Integer = (From _Item In Configuration.Current.FoodAgeCategories
                                      Where _Item.LowValue <= _AgeCalculation.FoodAgeInMonths AndAlso
                                            _Item.HighValue >= _AgeCalculation.FoodAgeInMonths AndAlso
                                            _Item.IsActive
                                      Select _Item).SingleOrDefault.ID
        Dim _IDToReturn As Integer
        If _IsFullyFormulaFed Then
            ' A woman who is not breastfeeding skips the ounce thresholds entirely.
            _IDToReturn = 5 'FFBF
        Else
            _IDToReturn = DetermineFormulaGivenAmountBasedOn(_NumberOfOuncesAMonth, _FoodAgeCategoryID)
        End If
        Return DataServicesFactory.GetFoodDataService.GetFormulaGivenAmountByID(_IDToReturn)

    End Function

    ''' <summary>
    ''' Calculated by Food Team in Non-Visual Basic Code to correct Food Issues with Calculation of Formula Given Amount.
    ''' EDIT: The query in the spec doesn't actually take into account one of the cases, which is when an Infant transitions from WIC Category of 'P' to 'I' on a later contact.  So we have to ensure it determines if an Infant is NO LONGER PRENATAL to determine how their FOOD_GNA_ID should be calculated.  
    ''' </summary>
    ''' <param name="ForIndividual"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Private Function DetermineFormulaGivenAmountBasedOnInfantPrescription(ByVal ForIndividual As Individual) As Lookup.FormulaGivenAmount

        ' The override applies only when this individual's ID equals m_IndividualOverrideID.
        ' ForIndividual.FoodAgeCategory must be non-null even when a prescription date is given,
        ' because its ID is read before the date is checked.
        Dim _FormulaGivenAmountID As Integer
        'First Determine if an Override has taken place as if so, bypass all the logic and just set the new Formula Given Amount to the overrides.
        If Me.m_IndividualOverrideID <> 0 AndAlso ForIndividual.ID = Me.m_IndividualOverrideID Then
            'Individual was Overridden so set their GNA TO the Override GNA instead of doing anything regarding their Food Prescription for that contact.
            _FormulaGivenAmountID = Me.m_OverrideFormulaGivenAmountID
        Else

            'Get the Individual's Food Age Category in Months which has to match whatever their Food Age Category is while the Prescription was being given.
            Dim _FoodAgeCategoryID As Integer = ForIndividual.FoodAgeCategory.ID
            Dim _FoodPrescriptions As List(Of FoodPrescription) = Nothing
            If Me.m_PrescriptionDate.HasValue = False Then
                'Get a default List of FoodPrescriptions(Generally just a single) as there is no given Prescription Date which determines to get them ALL.
                _FoodPrescriptions = DataServicesFactory.GetFoodDataService.GetFoodPrescription(ForIndividual.ID)
            Else
                'Attempt to get a single Food Prescription based on the given Prescription Date.
                Dim _FoodPrescription As FoodPrescription = FoodPrescription.GetFoodPrescription(ForIndividual.ID, Me.m_PrescriptionDate.Value)
                If _FoodPrescription IsNot Nothing Then
                    'If a single Food Prescription was returned then create a new list and add that single Prescription to it.
                    _FoodPrescriptions = New List(Of FoodPrescription)
                    _FoodPrescriptions.Add(_FoodPrescription)
                End If
                'MODIFY: The OLD code was INCORRECT as it did NOT recalculate the age of the Infant out based on the Pregnancy Outcome Date to get the correct Age Category (Food).   So we need to create a NEW Age object based on the Prescription Date.  The reason should NOT be the Current Date is because we are CERTIFICATION (not a Current Date Contact Date/Prescription Date situation will be given), and we already know the Prescription Date provided by the Callers Request.
                Dim _DeterminedFoodAgeCategory As Lookup.FoodAgeCategory = DetermineAgeCategory(ForIndividual.DateOfBirth, Me.m_PrescriptionDate.Value)
                ' When no active category spans the age at the prescription date, the individual's
                ' stored category ID is kept.
                If _DeterminedFoodAgeCategory IsNot Nothing Then
                    _FoodAgeCategoryID = _DeterminedFoodAgeCategory.ID
                End If
            End If

            ' With no prescription, the infant's own breastfeeding contact is used, with
            ' DateOfBirth standing in as the delivery date.
            If _FoodPrescriptions IsNot Nothing AndAlso
               _FoodPrescriptions.Count > 0 Then
                'Individual's FoodAgeCategory was determined based on time and is NOT always the FoodAgeCategory on the Individual so to ensure we don't incorrectly calculate FormulaGiventAmount which is type of Infant, for infants always assume less then a year.
                'We want only a SINGLE Cans date to determine if they are PBF-50 and PBF>50.
                Dim _OuncesPrescribed As Decimal = _FoodPrescriptions(0).TotalQtyPrescribedForFormula
                ' One formula passes the individual and subcategory, which enables the can
                ' comparison. Several formulas use the ounce thresholds alone.
                If _FoodPrescriptions(0).IsOnlyOneFormulaPrescribed = True Then
                    'Get the Individual's Formula Given Amount 
                    _FormulaGivenAmountID = DetermineFormulaGivenAmountBasedOn(_OuncesPrescribed, _FoodAgeCategoryID, ForIndividual, _FoodPrescriptions(0).ReturnOnlyFormulaPrescribedSubcategoryID(_FoodPrescriptions(0).GetFoodPrescriptionDetails))
                Else
                    '2 or more Prescriptions were prescribed so we can pass null in for Individual and -1 for the SubcategoryID.
                    _FormulaGivenAmountID = DetermineFormulaGivenAmountBasedOn(_OuncesPrescribed, _FoodAgeCategoryID)
                End If

            Else
                'IF NO PRESCRIPTIONS EXIST for a specific Contact Date then it will be assumed to use the BF Contact Data instead for prior Contacts during Data Migration.
                _FormulaGivenAmountID = DetermineFormulaGivenAmountBasedonBFContact(ForIndividual.ID, False, ForIndividual.DateOfBirth).ID
            End If
        End If
        Return DataServicesFactory.GetFoodDataService.GetFormulaGivenAmountByID(_FormulaGivenAmountID)

    End Function

    ''' <summary>
    ''' Order of checks: any nonzero m_OverrideFormulaGivenAmountID wins for every individual passed
    ''' in. Then 0 ounces means FullyBreastfed, 1 up to half FNB means PBF&lt;50, a single
    ''' prescribed subcategory for a child uses the can comparison, and otherwise the max amount
    ''' decides.
    ''' </summary>
    Public Function DetermineFormulaGivenAmountBasedOn(ByVal NumberOfOuncesAMonth As Integer,
                                                      ByVal FoodAgeCategoryID As Integer,
                                                      Optional ByVal Individual As Individual = Nothing,
                                                      Optional ByVal FoodSubcategoryID As Integer = -1) As FormulaGivenAmountEnum

        'This function will take in multiple parameters as optionals which will allow us to determine if a Prescription is looking at only 1 Food Prescribed or a combination of multiple and use Individual and SubcategoryID parameters only if conditions would warrant it.
        'There will be times when all parameters are relevant to be passed in, and other times when only NumberOfOuncesAMonth and FoodAgeCategoryID makes since to be passed in only.

        Dim _FormulaGivenAmount As FormulaGivenAmountEnum
        'First Determine if an Override has taken place as if so, bypass all the logic and just set the new Formula Given Amount to the overrides.
        'UPDATE: We should now consider if an override has taken place and FORCE the Formula Given Amount to it, so we can stop the problem where we have to swap the GNA in the Module when we are in a Recertification Situation which can run into issues with the Continuous Wap.
        If m_OverrideFormulaGivenAmountID <> 0 Then
            'Individual was Overridden so set their GNA TO the Override GNA instead of doing anything regarding their Food Prescription for that contact.
            _FormulaGivenAmount = CType(m_OverrideFormulaGivenAmountID, FormulaGivenAmountEnum)
        ElseIf NumberOfOuncesAMonth = 0 Then

            'Demand the lowest GNA (Fully Breastfed) if they are FBF
            _FormulaGivenAmount = FormulaGivenAmountEnum.FullyBreastfed

        Else

            'Get both Max Formula Amount and 1/2 FNB in Ounces so we can determine what Formula Given Amount should be.
            'Lowest Being a PBF-Less Then 50%, PBF > 50%, Most being a FFBF
            'Get Max Formula Amount for the given age category.
            Dim _MaxFormulaAmountInOunces As Integer = DataServicesFactory.GetFoodDataService.GetMaxFormulaAmountInOuncesByAgeCategory(FoodAgeCategoryID)

            'UPDATE: 11/8/2016 - This code was updated to determine the 1/2 FNB based on the Food Age Category ID coming in if it is parent(4) it will be 0-5, all else 6-12.
            'Get the 1/2 FNB in Ounces
            Dim _HalfFNB As Integer = Me.DetermineOneHalfOfFNB(FoodAgeCategoryID)

            ' Both bounds are inclusive. For age category 3 the half FNB is 442, so 1 to 442
            ' ounces a month is PBF<50 and 443 goes on to the checks below.
            If NumberOfOuncesAMonth >= 1 And NumberOfOuncesAMonth <= _HalfFNB Then

                'If the Individual is fed less then 1/2 FNB and is NOT OVERRIDEN, then they are PBF-Less then 50% no matter how much formula is provided.
                'EDIT: If BF Contact has the number of ounces at 0 as if they are fully breastfeeding, then  the Formula Given Amount will always be Fully Breast Fed! We validate the number of ounces fed which is now 1 versus 0.
                _FormulaGivenAmount = FormulaGivenAmountEnum.PartiallyBreastfedLessThan50

            Else

                ' The can comparison needs a positive subcategory, a non-null Individual and
                ' IsChild, because Individual is cast to Child. It uses the age from New
                ' Age(DateOfBirth), not the prescription date.
                If FoodSubcategoryID > 0 AndAlso Individual IsNot Nothing AndAlso Individual.IsChild Then

                    'A single Formula was prescribed to an Infant so compare the number of cans of the given ounces against the number of cans of the Max Formula Amount.
                    Dim _FoodSubcategory As FoodSubcategory = FoodSubcategory.GetFoodSubcategory(FoodSubcategoryID)
                    Dim _Certification As Certification = m_IndividualsCertification
                    If _Certification Is Nothing And Individual IsNot Nothing Then
                        _Certification = Individual.ActiveCertification
                    End If
                    Dim _MaxFormulaCalculation As FormulaCalculation = New FormulaCalculation(CType(Individual, Child), _Certification, _FoodSubcategory, _MaxFormulaAmountInOunces, FormulaGivenAmountEnum.NotApplicable, New Age(CType(Individual, Child).DateOfBirth).AgeInMonths)
                    Dim _GivenFormulaCalculation As FormulaCalculation = New FormulaCalculation(CType(Individual, Child), _Certification, _FoodSubcategory, NumberOfOuncesAMonth, FormulaGivenAmountEnum.NotApplicable, New Age(CType(Individual, Child).DateOfBirth).AgeInMonths)
                    ' Equal can counts count as FullyFormulaFed. Only strictly fewer cans than the
                    ' max gives PBF>50.
                    If Not _GivenFormulaCalculation.TotalNumberOfCans < _MaxFormulaCalculation.TotalNumberOfCans Then
                        _FormulaGivenAmount = FormulaGivenAmountEnum.FullyFormulaFed
                    Else
                        _FormulaGivenAmount = FormulaGivenAmountEnum.PartiallyBreastfedMoreThan50
                    End If

                Else

                    'If the Individuals Percentage of Milk they get from their Mother is GREATER then 1/2 FNB but LESS then the Max Formula Given they are PBF-Greater then 50% and the amount of Milk they get from the Food Program will be the difference between the (Actual Formula Given They Receive-ActualMilkProvidedByTheMother).
                    If NumberOfOuncesAMonth > _HalfFNB And NumberOfOuncesAMonth < _MaxFormulaAmountInOunces Then

                        _FormulaGivenAmount = FormulaGivenAmountEnum.PartiallyBreastfedMoreThan50

                    ElseIf NumberOfOuncesAMonth >= _MaxFormulaAmountInOunces Then


                        _FormulaGivenAmount = FormulaGivenAmountEnum.FullyFormulaFed

                    End If

                End If

            End If

        End If
        ' A negative amount, or a half FNB at or above the max, can leave no branch assigned, and
        ' then the enum's default value is returned.
        Return _FormulaGivenAmount

    End Function

    ''' <summary>
    ''' Gives us back 1/2 the Amount of Food they are Prescribed for FormulaGivenAmount calculations.
    ''' </summary>
    ''' <param name="AgeCategoryID"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function DetermineOneHalfOfFNB(ByVal AgeCategoryID As Integer) As Integer

        'Determine Half of the Baby Food Package (Full Nutiritonal Budget)
        'UPDATE: 11/8/2016 - This code was updated to include the calculation if Food Category is 4=Parent and an Infant is between 0-5 in which the entire DOFP will be ALL the DOFM for the given Post Partum Age Category.  So its either 0=LOT_CODE:H9000(<=5m)/1=LOT_CODE:H9001(6-8m)/2=LOT_CODE:H9002(9-11m)
        Dim _HalfFNB As Integer
        Select Case AgeCategoryID
            Case 1, 2
                'Less then 6 months
                _HalfFNB = 364
            Case 3
                '9-11 months
                _HalfFNB = 442
            Case 4
                '0-5 months Parent and Infant.
                _HalfFNB = 312
            Case Else
                '12-24 months
                _HalfFNB = 104
        End Select
        Return _HalfFNB

    End Function

    Private m_InfantFormulaGivenAmountIDProvidedByCallingApplication As Integer

    Private m_FormulaPrescribedOnNonSavedViewModel As List(Of Tuple(Of Integer, Integer))
    Private Sub DetermineDyadLinkedData(ByVal wCategory As WicCategory, ByVal IndividualID As Integer, ByVal IndividualsCertification As Certification)

        Dim _PregnancyOutcomes As List(Of PregnancyOutcome)
        Dim drmMomsFormulaGivenAmountList As List(Of Lookup.FormulaGivenAmount)

        'NOTE: When calculating a Formula Given Amount for CPW we should consider the Date of Delivery of the YOUNGEST linked Child less then one year of age who is in the same Household and if there is no linked children less then a year old then the mother will need to be certified as pregnant(Currently).  Prior to this effort logic would just get the Pregnancy Outcomes with a DOD of Null, in which it was correct since the pregnancy was ongoing. Depending on the Child is the WIC CATEGORY, we need to determine if the since the Pregnancies actual outcome are now Linked.  In which the Pregnancies Linked Baby Outcomes should be weighted alone.  
        'If WIC CATEGORY is Prenatal, then potentially there are linked infants and you have to find the youngest one of age of BOTH this family, and the Mothers DOD and Data from the Pregnancy Outcomes.  Otherwise it is a Breastfeeding Contact for the given Infant & Data received from the Prior Pregnancy Outcomes.
        If wCategory = WicCategory.P Then

            ' On this branch outcomes come from the family's linked children under one year, not
            ' from IndividualsCertification.
            _PregnancyOutcomes = PregnancyOutcome.GetPregnancyOutcomesForLinkedChildrenLessThanOneYearOld(m_Individual.FamilyID)

            'Get the most recent linked child so we can assign the YoungestDyadLinked Datetime we need to live in the code.  Happens only in a Prenatal situation on Certification.
            Dim _YoungestDyadLinkedDateOfBirth As Date = Date.MinValue

            ' The > comparison keeps the latest DateOfBirth among the linked children.
            ' Date.MinValue marks that no child was found, and outcomes without a Child are
            ' skipped.
            For Each _PregnancyOutcome As PregnancyOutcome In _PregnancyOutcomes
                'Check if the Pregnacy Result was a Live Birth or Fetal Death
                Dim _Child As Child = _PregnancyOutcome.Child
                If _Child IsNot Nothing Then
                    'Live Births and Fetal Deaths
                    If (_Child.DateOfBirth > _YoungestDyadLinkedDateOfBirth) Then
                        _YoungestDyadLinkedDateOfBirth = _Child.DateOfBirth
                    End If
                End If
            Next

            If _YoungestDyadLinkedDateOfBirth <> Date.MinValue Then
                'Save off the most recent linked Dyad based on the WicCategory and Pregnancy IF it is NOT Default Date.
                m_YoungestDyadLinkedDateOfBirth = _YoungestDyadLinkedDateOfBirth
            Else
                m_YoungestDyadLinkedDateOfBirth = Nothing
            End If
        Else
            If IsNothing(IndividualsCertification) = False AndAlso
               IndividualsCertification.Pregnancy IsNot Nothing Then

                _PregnancyOutcomes = IndividualsCertification.Pregnancy.PregnancyOutcomes

            Else
                _PregnancyOutcomes = New List(Of PregnancyOutcome)
            End If
        End If

        'If we are in Certification Processing then we are passing all the Formula Given Amounts of the Pregnancy we just saved(If it has data like Child ID, Child Age, and Child FormulaGivenAmount) in the Tuple. This is so we can make sure our code runs to verify the Newly added child onto the Pregnancy is Partially Breast fed - More then 50% of their Food Given Amount.
        'FYI: The reason we are passing in the values on the View Model is not too big since the user has to visually not see and select the option for Breast Feeding on the Pregnancy Outcome Detail Question.  The values onthe view model would not persist on Flow Changes unless the User decides to do a Lookup.  When the user makes a Lookup after selecting Yes or No for collapsed items controlled by a Visibility Flag gets hidden which CAN clear the items, but NOT by a Flow Change.
        'The reason we are NOT checking that values are missing from the Certification for Breast Feeding on a SAVED Pregnancy Outcome, is because Certification is NOT complete without a complete Certification.  We didn't want to be that strict but also we don't want to make CPW crash instead.
        Dim _drmFormulaGivenAmountList As New List(Of Lookup.FormulaGivenAmount)
        ' When view-model tuples are supplied, they replace the pregnancy-outcome evaluation
        ' completely. Only Item2 is read, as a formula given amount ID. An empty tuple list
        ' therefore ends up as FFBF.
        If Me.m_FormulaPrescribedOnNonSavedViewModel IsNot Nothing Then
            For Each _PresecribedConfirmedFormula As Tuple(Of Integer, Integer) In Me.m_FormulaPrescribedOnNonSavedViewModel
                _drmFormulaGivenAmountList.Add(DataServicesFactory.GetFoodDataService.GetFormulaGivenAmountByID(_PresecribedConfirmedFormula.Item2))
            Next
        Else

            'Determine if there is a live birth, that is breastfeeding.
            For Each _PregnancyOutcome As PregnancyOutcome In _PregnancyOutcomes
                'Check if the Pregnancy Result was a Live Birth or Fetal Death
                If _PregnancyOutcome.PregnancyBirthResult.IsResultDeath = False Then
                    'Live Births and NOT Fetal Deaths
                    If _PregnancyOutcome.ChildID Is Nothing OrElse
                       _PregnancyOutcome.ChildID = 0 Then
                        'Children of BF Mothers should use Delivery Asked in a Pregnancy Outcome because CPW should always be providing a Date of Delivery at that point as we are certifying that.
                        Dim _ContactDateForCertification As Date
                        ' This path dereferences IndividualsCertification.Pregnancy even on the
                        ' prenatal branch, where outcomes come from the family. So any live-birth
                        ' outcome without a ChildID requires a certification that has a Pregnancy.
                        If IndividualsCertification.Pregnancy.DeliveryDate.HasValue Then
                            _ContactDateForCertification = IndividualsCertification.Pregnancy.DeliveryDate.Value
                        Else
                            ' If no date was given for certification then Prenatals are assumed to be at their current date ie, Today.
                            ' If no Date of Delivery has been given yet for a Prenatal, then its irrational to say they should be getting more food, since they AREN'T BABIES YET!
                            _ContactDateForCertification = TormevoDate.Today
                        End If
                        _drmFormulaGivenAmountList.Add(Me.DetermineFormulaGivenAmountBasedonBFContact(IndividualID, True, _ContactDateForCertification))

                    Else
                        'Infants can put their Date of Delivery during Certification Time.  
                        _drmFormulaGivenAmountList.Add(DetermineFormulaGivenAmountBasedOnInfantPrescription(_PregnancyOutcome.Child))

                    End If
                End If
            Next

        End If
        ' Precedence is FBF (ID 2), then PBF<50 (ID 3), then PBF>50 (ID 4), and anything else
        ' gives FFBF. Examples: [2, 4, 4] gives FBF without multiples, because only ID 2 entries
        ' are counted in that branch. [3, 4] gives PBF<50 with multiples. [4] gives PBF>50 without
        ' multiples. An empty list gives FFBF without multiples.
        drmMomsFormulaGivenAmountList = _drmFormulaGivenAmountList

        'Now that we have all the Live Births (SINGLE BABIES/TWINS) and each of their Breastfeeding status' determine MotherOfMultiples/NOT and if the Mother is only 1 child breast feeding in which case we consider her FBF.
        If drmMomsFormulaGivenAmountList.Where(Function(x) x.ID = 2).Any Then
            'If any of the FormulaGivenAmounts resulted in a Lactating Mother with FBF then right away the entire group of Children are FBF.
            'NOTE THERE SHOULD NEVER BE A SITUATION WHERE A LIVE BIRTH OF MORE THEN 1 BY A SINGLE MOTHER IS BF and NYES is selected on POD.
            'Since the default looks at FNK and Individuals set as FFBF. Set this INITIAL STATUS TO FBF
            'STATIC ID: 2 	FBF 	FULLY BREAST FED
            m_FormulaGivenAmount = FormulaGivenAmountEnum.FullyBreastfed

            'Should NOT need to change its status either unless there is 2 or more PBF for the Mother which means now she becomes a MOM.
            'Lets count the PBF and if any count greater then 1, then make sure to set Mother of Multiples for calculating the Food Classification at top of stack.
            'STATIC ID: 4 	PBF>50	PARTIALLY BREAST FED: GREATER THAN 50% OF NEED FNB COVERED
            'STATIC ID: 3 	PBF<50	PARTIALLY BREAST FED: LESS THAN 50% OF NEED FNB COVERED
            If drmMomsFormulaGivenAmountList.Where(Function(x) x.ID = 2).Count > 1 Then
                m_MotherOfMultiples = True
            End If

        Else
            'No FBF Found so now detect if any PBF Greater then 50% or Less then 50% exists as typically Less then 50% is typically the pre-dominate FGA for Children.

            'STATIC ID: 4 	PBF>50	PARTIALLY BREAST FED: GREATER THAN 50% OF NEED FNB COVERED
            'STATIC ID: 3 	PBF<50	PARTIALLY BREAST FED: LESS THAN 50% OF NEED FNB COVERED
            If drmMomsFormulaGivenAmountList.Where(Function(x) x.ID = 3 OrElse
                                                               x.ID = 4).Any Then
                If drmMomsFormulaGivenAmountList.Where(Function(x) x.ID = 3).Any Then
                    m_FormulaGivenAmount = FormulaGivenAmountEnum.PartiallyBreastfedLessThan50
                Else
                    m_FormulaGivenAmount = FormulaGivenAmountEnum.PartiallyBreastfedMoreThan50
                End If
                'If we have Multiple Children which exist and at least 2  
                If drmMomsFormulaGivenAmountList.Where(Function(x) x.ID = 3 OrElse
                                                                   x.ID = 4).Count > 1 Then
                    m_MotherOfMultiples = True
                End If
            Else
                'All Children are FNK or FFBF. 
                m_FormulaGivenAmount = FormulaGivenAmountEnum.FullyFormulaFed
                m_MotherOfMultiples = False
            End If
        End If
    End Sub

    ''' <summary>
    ''' Every call starts from a clean state. The formula given amount goes back to the enum's
    ''' default and the multiples flag to False. DetermineDyadLinkedData depends on this reset,
    ''' because it only ever sets m_MotherOfMultiples to True. Only the branches below assign a
    ''' formula given amount, so an uncertified woman who is not B, or a child whose food WIC
    ''' category ID is neither 4 nor 5, keeps the default value.
    ''' </summary>
    Private Sub DetermineMotherOfMultiplesAndFormulaGivenAmount(ByVal Individual As Individual, ByVal IndividualsCertification As Certification)
        'Force Reset it so whenever DetermineMotherOfMultiplesAndFormulaGivenAmount is called it will ALWAYS be RE Determined, this solves debug Code that runs Get FoodClassification() before actually calculating Formula Given Amount.
        m_MotherOfMultiples = Nothing
        'GIVE THEM the lowest Nutritional if there is NO IMMEDIATE CONDITION THAT DETERMINES FORMULA GIVEN AMOUNT DATA born overridden in this case should be a NA FNK/BF-ND/FFBF-ND all outseems.
        m_FormulaGivenAmount = Nothing

        If Individual.IsWoman Then
            Dim _Woman As Woman = CType(Individual, Woman)
            If _Woman.IsCertified = False Then
                'If a Woman is not certified yet then logic for Formula will only fall under a B Individual.  *NOTE: Certified Women have a Lactating flag on their Pregnancy Object which is populated when Certified.  Adult Individuals however will want to be tagged as Breast-Feeding during an active B Contact as of Today's Date while actively certified, which will use those logic
                Select Case _Woman.WicCategory
                    ' An uncertified B woman always gets FullyFormulaFed. Other uncertified
                    ' categories keep the reset default.
                    Case WicCategory.B
                        'B are assumed to be FFBF-ND as they are 1 MONTH Babies.
                        m_FormulaGivenAmount = FormulaGivenAmountEnum.FullyFormulaFed
                End Select
            Else
                'When Women are Certified then Prenatals can be tagged as PBF > 50, PBF < 50, FBF. B's can be tagged as FNK and FFBF.
                Select Case _Woman.WicCategory
                    ' IndividualsCertification is dereferenced in the condition below before the
                    ' null check further down, so a certified prenatal must be given a
                    ' certification.
                    Case WicCategory.P

                        ' **PRENATALS: Logic should be consistent in an Individuals Certification Flow when they check on the Breastfeeding flag on a SAVED AND UNSAVED Pregnancy.

                        'Get the latest saved Pregnancy Outcomes for a Mother and depending on her WIC Category either being a 'P' Based on the Children and if they are marked as NOT Breastfed then they are false and if not FAlse. Factor in what FFBF-ND for the given Child of she is a B.  This is only for CERTIFICATION FLOW UPDATE:1/30/20 - Problem.  I am getting hit with a problem where I made a Pregnancy Prescription the Formula Given Amount is being over written with that of the B Dyad result.  That is WRONG.  I don't know if the PRENATAL being PBF-50 overrides their Dyad'd Baby as they are the most reliant on the Workstation. Without clear answers I am going to instead prescribe to ensure Pregnant Women that are CURRENTLY BREAST FEEDING show in CPW as Partially Breastfed-More Then 50%.
                        If (IndividualsCertification.Pregnancy IsNot Nothing AndAlso
                            IndividualsCertification.Pregnancy.IsCurrentlyBreastFeeding.GetValueOrDefault = True
                           ) Then
                            ' Only a currently breastfeeding prenatal looks at linked children. An
                            ' FBF or PBF<50 result is kept by the early return. Any other result
                            ' is replaced by NotApplicable below, and the multiples flag is
                            ' replaced only when InfantFetusCount has a value.
                            DetermineDyadLinkedData(WicCategory.P, _Woman.ID, IndividualsCertification)
                            'Only if it is FBF or PBFLT-50 should we give the Pregnancy Outcome Children Imprecise Food from the Prenatal.
                            If (Me.m_FormulaGivenAmount = FormulaGivenAmountEnum.FullyBreastfed Or
                                Me.m_FormulaGivenAmount = FormulaGivenAmountEnum.PartiallyBreastfedLessThan50) Then
                                Return
                            End If
                        End If

                        'If any type of Dyad Pair selected is NONE then we should get our File Goes info from the given Pregnancy Outcomes for a given Prenatal which isn't currently BF, but was.
                        'If any of the B's of the Above Prenatal got Pregnancy Outcomes then force a check by calling this function. If no Pregnancy Outcome exists then B's FG to FNK nobreak's FBF-ND for the given Child. 
                        'Since Certification is in progress put declare that by forcing in FNK (NOMOMORSEM) as the possible starting point.
                        'FORCE RESET FOR ANY PRENATAL THAT ISN'T CURRENTLY BF. FIXED FOR FUTURE COMPLICATION PROBLEMS.
                        m_FormulaGivenAmount = FormulaGivenAmountEnum.NotApplicable
                        If IsNothing(IndividualsCertification) = False Then
                            Dim certificationPregnancy As Pregnancy = IndividualsCertification.Pregnancy
                            If certificationPregnancy IsNot Nothing AndAlso
                               certificationPregnancy.InfantFetusCount.HasValue Then
                                ' HasValue was checked, so the lifted comparison has a value. A
                                ' count of 2 gives True and a count of 1 gives False.
                                m_MotherOfMultiples = (certificationPregnancy.InfantFetusCount > 1).Value
                            End If
                        End If


                    Case WicCategory.B
                        'Dyad Linked to a Breastfeeding Mom as having a B as a Child as the Prenatal is breastfeeding.
                        'If a Prenatal is not BF and from a B's POINT OF VIEW. They were an INFANT that got SEM6-FOF-NOMOMORSEM and had a Food Given Amount that FOF-NF(There is no equivlant for Infants so we need to code the equivlant).  FYI FNK is when FOF-NF has been determined for an individual who is 5 days. 
                        DetermineDyadLinkedData(WicCategory.B, _Woman.ID, IndividualsCertification)
                End Select
            End If 'Is Certified
        ElseIf m_Individual.IsChild Then
            'Children logic is determined and CAN ONLY BE tagged as an FLF(FNK),FFBF-ND if the Child is an invidual 0-5 months of age a BF-ND, and FBF <= 5 months of age.
            'FLF flag does NOT exist so essentially FLF is tied to FNK meaning its days, while FFBF-ND is for day 6 and beyond.
            'STATIC ID: 5 	FFBF	FULLY FORMULA FED 	*NO Dyad Requirements needed.
            If FoodWicCategory.ID = 5 Then
                ' FFBF - Day 6 and beyond.
                Me.m_FormulaGivenAmount = FormulaGivenAmountEnum.NotApplicable
            ElseIf FoodWicCategory.ID = 4 Then

                'Always get a Determined Formula Given Amount of prescription date is not saved.
                If Me.m_InfantFormulaGivenAmountIDProvidedByCallingApplication = 0 Then
                    'This is Legacy code needed for the override in Prescription Processing when its ran at Day == 0 comming from PRESEMFORK TO FNK or VICE VERSA.
                    'GNA is based on the mothers BF Milk to Formula State.  If the Infant is still Fully Breastfed (BF With no answer regarding formula) then give them FNK. There Formula Given can vary so we need to get the Infants most recent BF Contact on its Mother which you can then do some math on and determine. *Note: The Child can have a constraint of HAVING to have BF Contact data during the last Pregnancy Outcome when they were born, since this is legacy code for Day==0 and the Infant is already set FOF-PresCan/NOMOMORSEM during Certification/Prescription Processing Part 2.  At day == 1 we can commit to give them the new Pregnancy Outcome/BF Contact Data for PGBFT - 50 assigning them PRESCAN instead of having to use NOMOMORSEM.
                    'THIS IS FOR LEGACY CODE TO SUPPORT Individuals that didn't have prescription to determine Formula Given Amount by or if Certifying an Infant below the age of FNK.
                    Dim _NumberOfOuncesAMonth As Integer = DetermineNumberOfOuncesOfFormulaAMonthBasedOnAmountReportedOnMostRecentBFContact(m_Individual.ID, False)
                    ' FoodAgeCategory must resolve to a category here, because its ID is read
                    ' directly.
                    Me.m_FormulaGivenAmount = DetermineFormulaGivenAmountBasedOn(_NumberOfOuncesAMonth, FoodAgeCategory.ID)

                Else

                    'In Prescription Processing the sole call of 1 scenario should be true, if Infant is on Day == 0 and the Food Classification is about to flip from (FNK to NOMOMORSEM and VICE VERISE) during Certification.
                    'All Other FNK - Day 0 that are greater then 1 should be using NOMOMORSEM.
                    'THIS WILL HAVE us use the FGA ID provided from the calling Application's Prescription Processing with an override.
                    Me.m_FormulaGivenAmount = CType(Me.m_InfantFormulaGivenAmountIDProvidedByCallingApplication, FormulaGivenAmountEnum)

                End If
            End If

        End If

    End Sub

End Class
