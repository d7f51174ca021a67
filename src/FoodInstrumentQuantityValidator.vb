' Decides whether a food instrument's contents are allowed for one participant on a target date.
' Construction loads or takes the instrument, fixes its issue date and derives the participant's
' food age category and WIC category; SetAgeCatID relies on FI already being set, because
' HasOnlyFormula reads its details. IsValid picks the food classifications for that category. It
' then either checks that the manual template's classification is among them, or walks every
' detail. In that walk it enforces per-item, per-food-category and total formula limits, returning
' False at the first breach.
Partial Public Class FoodInstrumentQuantityValidator

    Private AgeCatID As FoodAgeCategoryEnum?
    Private WicCatID As WicCategory?
    Private m_TargetDate As DateTime
    Private m_IssueDate As DateTime
    Private FI As FoodInstrument

    Public Sub New(ByVal participantID As String, ByVal targetDate As DateTime, ByVal SerialNumber As Decimal)
        ' Looks the instrument up by serial number; FI must be assigned before SetAgeCatID runs,
        ' since the formula-only check reads its details.
        FI = FoodInstrument.GetFoodInstrumentBySerialNumber(SerialNumber)
        SetAgeCatID(participantID, targetDate)

        ' An instrument without an issued date uses the target date as its issue date, which later
        ' feeds the formula rounding in IsValid.
        If FI.IssuedDate.HasValue Then
            m_IssueDate = FI.IssuedDate.Value
        Else
            m_IssueDate = targetDate
        End If
    End Sub

    Public Sub New(ByVal participantID As String, ByVal targetDate As DateTime, ByVal foodInstrument As FoodInstrument)
        FI = foodInstrument
        SetAgeCatID(participantID, targetDate)

        If FI.IssuedDate.HasValue Then
            m_IssueDate = FI.IssuedDate.Value
        Else
            m_IssueDate = targetDate
        End If
    End Sub

    Private Sub SetAgeCatID(ByVal participantID As String, ByVal targetDate As DateTime)
        Dim thisIndiv = Family.GetIndividualorNothingByParticipantId(participantID)
        m_TargetDate = targetDate

        ' Any failure while reading the WIC category is swallowed and leaves WicCatID as Nothing,
        ' so the WIC branch in IsValid then matches no case.
        WicCatID = Nothing
        Try
            WicCatID = thisIndiv.GetWICCategory(targetDate)
        Catch
        End Try

        Dim thisIndivAge = New Age(thisIndiv.DateOfBirth, targetDate)

        ' Finds the configured range whose inclusive low and high bounds contain the age in food
        ' months; SingleOrDefault throws if overlapping ranges give more than one match, and
        ' yields Nothing if none matches.
        Dim FoodAgeCategory = (From _Item In Configuration.Current.FoodAgeCategories
                               Where _Item.LowValue <= thisIndivAge.FoodAgeInMonths AndAlso _Item.HighValue >= thisIndivAge.FoodAgeInMonths Select _Item).SingleOrDefault

        If FoodAgeCategory Is Nothing Then
            AgeCatID = Nothing
        Else
            AgeCatID = CType(FoodAgeCategory.ID, FoodAgeCategoryEnum)
            ' A 6-to-12-month participant whose instrument holds only formula is treated as 4-to-5
            ' months; an instrument with no details also counts as formula-only here.
            If AgeCatID = FoodAgeCategoryEnum.Months6To12 AndAlso HasOnlyFormula Then
                AgeCatID = FoodAgeCategoryEnum.Months4To5
            End If
        End If

    End Sub


    ''' <summary>
    ''' True unless some detail's subcategory is not formula, so an empty detail list yields True.
    ''' </summary>
    Private ReadOnly Property HasOnlyFormula As Boolean
        Get
            Dim FoodSubcategories = Cache.RetrieveList(Of FoodSubcategory)(CachingScope.Database)
            For Each Detail In FI.FoodInstrumentDetails
                Dim thisSubcategory = (From sc In FoodSubcategories
                          Where sc.ID = Detail.FoodSubcategoryID Select sc).FirstOrDefault
                If Not thisSubcategory.IsFormula Then
                    Return False
                End If
            Next

            Return True
        End Get
    End Property


    Public Function IsValid() As Boolean
        Dim AllClassifications As List(Of FoodClassification) = FoodClassification.GetAll()
        Dim ClassificationsForThisFI As List(Of FoodClassification) = Nothing
        Dim AllFoods As List(Of Food)
        Dim foodsForThisFI As List(Of Food)
        Dim maxFreePeriodQuantities As Dictionary(Of Int32, Decimal)
        Dim accumFreePeriodQuantities As Dictionary(Of Int32, Decimal)

        Select Case AgeCatID
            Case FoodAgeCategoryEnum.Months0To3, FoodAgeCategoryEnum.Months4To5, FoodAgeCategoryEnum.MedicalUnder12, FoodAgeCategoryEnum.Months6To12
                ClassificationsForThisFI = (From fc In AllClassifications Where fc.ctWicCategoryID = WicCategory.I Select fc).ToList()
            Case FoodAgeCategoryEnum.AgeOver12, FoodAgeCategoryEnum.MedicalOver12
                ClassificationsForThisFI = (From fc In AllClassifications Where fc.ctWicCategoryID = WicCategory.C Select fc).ToList()
            Case FoodAgeCategoryEnum.WIC
                Select Case WicCatID
                    Case WicCategory.P
                        ClassificationsForThisFI = (From m In AllClassifications Where m.ctWicCategoryID = WicCategory.P).ToList
                    Case WicCategory.B
                        ClassificationsForThisFI = (From m In AllClassifications Where m.ctWicCategoryID = WicCategory.B).ToList
                    Case WicCategory.N
                        ClassificationsForThisFI = (From m In AllClassifications Where m.ctWicCategoryID = WicCategory.N).ToList
                End Select
        End Select

        'If a template is not being used then perform the Food Classification restriction check for 
        'the selected Food Classification on the Food Instrument.
        If Not Model.SystemConfiguration.Current.IsManualTemplateSelected Then

            ' Valid only when the template names a classification and that classification is among
            ' those chosen for this participant's category.
            If FI.ManualTemplate.FoodClassificationID.HasValue Then
                Dim FoodClassificationIDFromManualTemplate = FI.ManualTemplate.FoodClassificationID.Value
                Dim indivFoodClassifications = (From fc In ClassificationsForThisFI
                                                Where fc.ID = FoodClassificationIDFromManualTemplate
                                                Select fc)
                If Not indivFoodClassifications Is Nothing AndAlso indivFoodClassifications.Count > 0 Then
                    Return True
                Else
                    Return False
                End If
            Else
                Return False
            End If

        Else 'If a template/AIP is being used then perform Food Quantity validations (on every UPC).
            AllFoods = Food.GetFoodsForAllSubcategories
            ' Keeps only foods whose classification belongs to this participant's category; every
            ' limit below is drawn from these foods.
            foodsForThisFI = (From f In AllFoods Join fc In ClassificationsForThisFI On f.FoodClassificationID Equals fc.ID Select f).ToList
            maxFreePeriodQuantities = New Dictionary(Of Int32, Decimal)
            accumFreePeriodQuantities = New Dictionary(Of Int32, Decimal)
            Dim maxFormulaQuantity As Decimal = 0

            Dim accumFormulaQuantity As Decimal = 0

            Dim FoodSubcategories = Cache.RetrieveList(Of FoodSubcategory)(CachingScope.Database)

            For Each Detail In FI.FoodInstrumentDetails
                Dim thisSubcategory = (From sc In FoodSubcategories
                                       Where sc.ID = Detail.FoodSubcategoryID Select sc).FirstOrDefault
                ' The item limit is the largest MaximumQuantity among the allowed foods in the
                ' detail's subcategory, skipping foods with subcategory 0.
                Dim MaxPerFoodItem = (From _Detail In foodsForThisFI
                                      Where _Detail.FoodSubcategoryID <> 0 AndAlso _Detail.FoodSubcategoryID = Detail.FoodSubcategoryID
                                      Select _Detail.MaximumQuantity).Max

                Dim ParticipantSpecificQuantity = (From _Detail In foodsForThisFI
                                  Where _Detail.FoodSubcategoryID <> 0 AndAlso _Detail.FoodSubcategoryID = Detail.FoodSubcategoryID AndAlso
                                  _Detail.MedicalDocumentationQuantity.HasValue
                                  Select _Detail.MedicalDocumentationQuantity).Max

                ' A medical documentation quantity raises the item limit only when it is larger
                ' than the standard maximum; with none on file the maximum stands.
                If ParticipantSpecificQuantity > MaxPerFoodItem Then
                    MaxPerFoodItem = ParticipantSpecificQuantity
                End If

                Dim freePeriodQuantity As Decimal
                If thisSubcategory.IsFormula AndAlso MaxPerFoodItem > 0 Then
                    freePeriodQuantity = thisSubcategory(m_TargetDate, m_IssueDate)
                    If Not freePeriodQuantity = 0 Then
                        ' Rounds the formula limit up to a whole multiple of the quantity the
                        ' subcategory gives for the target and issue dates: a limit of 10 with a
                        ' value of 3 becomes Ceiling(10 / 3) * 3 = 12. A zero value leaves the
                        ' limit unchanged.
                        MaxPerFoodItem = Math.Ceiling(MaxPerFoodItem / freePeriodQuantity) * freePeriodQuantity
                    End If
                End If

                'Verify whether the individual detail quantity does not exceed the maximum quantity
                If Detail.Quantity > MaxPerFoodItem Then
                    Return False
                End If

                ' Both dictionaries are keyed by food category and seeded together, so later
                ' lookups in either never miss.
                If Not maxFreePeriodQuantities.ContainsKey(thisSubcategory.FoodCategoryID) Then
                    maxFreePeriodQuantities.Add(thisSubcategory.FoodCategoryID, 0)
                    accumFreePeriodQuantities.Add(thisSubcategory.FoodCategoryID, 0)
                End If

                ' The category cap is the largest item limit seen so far, not a sum, and it is
                ' checked after each detail. With limits 12 then 8 and quantities 7 then 6, the
                ' total of 13 exceeds 12 and the instrument fails.
                If maxFreePeriodQuantities(thisSubcategory.FoodCategoryID) < MaxPerFoodItem Then
                    maxFreePeriodQuantities(thisSubcategory.FoodCategoryID) = MaxPerFoodItem
                End If

                accumFreePeriodQuantities(thisSubcategory.FoodCategoryID) += Detail.Quantity

                If accumFreePeriodQuantities(thisSubcategory.FoodCategoryID) > maxFreePeriodQuantities(thisSubcategory.FoodCategoryID) Then
                    Return False
                End If

                'Set the max formula quantity. This is the maximum quantity any formula food item detail can be set to.
                If thisSubcategory.IsFormula Then
                    accumFormulaQuantity += Detail.Quantity
                    If MaxPerFoodItem > maxFormulaQuantity Then
                        maxFormulaQuantity = MaxPerFoodItem
                    End If

                    'Verify whether the sum of formula detail quantities does not exceed the max formula quantity 
                    If maxFormulaQuantity < accumFormulaQuantity Then
                        Return False
                    End If
                End If
            Next

            ' Reached only when every detail passed the item, category and formula checks.
            Return True
        End If

    End Function


End Class
