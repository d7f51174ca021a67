' Builds two lazily created CacheFramework instances: one for single model objects looked up by an
' integer ID, and one for lists looked up by an integer scoping key. Most registrations pass the
' framework a type, three numbers, a flag and a pair of delegates that take the same integer key.
' The first delegate calls a DataServicesFactory service to fetch the data, and the second calls
' the matching TimeStamp or LatestUpdate method. Retrieve, Add, Remove, CachedItems and
' DeleteIsolatedStorage act on the single-item cache, while RetrieveList, RetrieveFromList and
' RemoveList act on the list cache. Neither cache is built until a member first reads its Value,
' so that first call runs every registration for that cache.
Imports Tormevo.Framework

Public Module Cache

    ''' <summary>
    ''' Lazy with a factory and no mode argument uses thread-safe ExecutionAndPublication. The
    ''' registration block below therefore runs once, even if several threads touch the cache at the
    ''' same moment. If the factory throws, the Lazy caches that exception, and every later Value
    ''' access rethrows it instead of retrying.
    ''' </summary>
    Private m_Cache As Lazy(Of CacheFramework) = New Lazy(Of CacheFramework)(
        Function()
            ' All registrations are made on this local instance before it is returned, so no
            ' caller can reach a framework that has only part of its types registered.
            Dim c As New CacheFramework
            With c

                ' Arguments are positional: after the type come three numbers and a flag, whose
                ' meaning belongs to AddCacheableType. The third number is written as 10 * 60 =
                ' 600. Both delegates receive the same ID, so the fetch and its TimeStamp call
                ' always refer to the same record.
                .AddCacheableType(GetType(Family), 10, 10 * 60, 5, False,
                    Function(ID As Integer) DataServicesFactory.GetFamilyDataservice.GetFamily(ID),
                    Function(ID As Integer) DataServicesFactory.GetFamilyDataservice.GetFamilyTimeStamp(ID))

                .AddCacheableType(GetType(Child), 10, 10 * 60, 5, False,
                    Function(ID As Integer) DataServicesFactory.GetFamilyDataservice.GetChild(ID),
                    Function(ID As Integer) DataServicesFactory.GetFamilyDataservice.GetChildTimeStamp(ID))

                .AddCacheableType(GetType(Woman), 10, 10 * 60, 5, False,
                    Function(ID As Integer) DataServicesFactory.GetFamilyDataservice.GetWoman(ID),
                    Function(ID As Integer) DataServicesFactory.GetFamilyDataservice.GetWomanTimeStamp(ID))

                ' Application, Certification and CertificationDetail pass 3 as the fourth
                ' argument, where the other family and contact types pass 5. Their delegates are
                ' keyed by IndividualID rather than by a plain ID.
                .AddCacheableType(GetType(Application), 10, 10 * 60, 3, False,
                    Function(IndividualID As Integer) DataServicesFactory.GetCertificationDataService.GetApplication(IndividualID),
                    Function(IndividualID As Integer) DataServicesFactory.GetCertificationDataService.GetIndividualApplicationTimeStamp(IndividualID))

                .AddCacheableType(GetType(Certification), 10, 10 * 60, 3, False,
                    Function(IndividualID As Integer) DataServicesFactory.GetCertificationDataService.GetActiveCertification(IndividualID),
                    Function(IndividualID As Integer) DataServicesFactory.GetCertificationDataService.GetIndividualActiveCertificationTimeStamp(IndividualID))

                ' CertificationDetail reuses the timestamp call of the Certification registration
                ' above, so for a given IndividualID both registrations supply the same
                ' second-delegate result.
                .AddCacheableType(GetType(CertificationDetail), 10, 10 * 60, 3, False,
                    Function(IndividualID As Integer) DataServicesFactory.GetCertificationDataService.GetActiveCertificationDetails(IndividualID),
                    Function(IndividualID As Integer) DataServicesFactory.GetCertificationDataService.GetIndividualActiveCertificationTimeStamp(IndividualID))

                .AddCacheableType(GetType(DietaryContact), 10, 10 * 60, 5, False,
                    Function(ID As Integer) DataServicesFactory.GetCertificationDataService.GetDietaryContact(ID),
                    Function(ID As Integer) DataServicesFactory.GetCertificationDataService.GetDietaryContactTimeStamp(ID))

                .AddCacheableType(GetType(ChildSocialContact), 10, 10 * 60, 5, False,
                    Function(ID As Integer) DataServicesFactory.GetCertificationDataService.GetChildSocialContact(ID),
                    Function(ID As Integer) DataServicesFactory.GetCertificationDataService.GetChildSocialContactTimeStamp(ID))

                .AddCacheableType(GetType(WomanSocialContact), 10, 10 * 60, 5, False,
                    Function(ID As Integer) DataServicesFactory.GetCertificationDataService.GetWomanSocialContact(ID),
                    Function(ID As Integer) DataServicesFactory.GetCertificationDataService.GetWomanSocialContactTimeStamp(ID))

                .AddCacheableType(GetType(RiskContact), 10, 10 * 60, 5, False,
                    Function(ID As Integer) DataServicesFactory.GetCertificationDataService.GetRiskContactByID(ID),
                    Function(ID As Integer) DataServicesFactory.GetCertificationDataService.GetRiskContactTimeStamp(ID))

                .AddCacheableType(GetType(ChildAnthropometricContact), 10, 10 * 60, 5, False,
                    Function(ID As Integer) DataServicesFactory.GetCertificationDataService.GetChildAnthropometricContact(ID),
                    Function(ID As Integer) DataServicesFactory.GetCertificationDataService.GetChildAnthroContactTimeStamp(ID))

                .AddCacheableType(GetType(WomanAnthropometricContact), 10, 10 * 60, 5, False,
                    Function(ID As Integer) DataServicesFactory.GetCertificationDataService.GetWomanAnthropometricContact(ID),
                    Function(ID As Integer) DataServicesFactory.GetCertificationDataService.GetWomanAnthroContactTimeStamp(ID))

                .AddCacheableType(GetType(BloodworkContact), 10, 10 * 60, 5, False,
                    Function(ID As Integer) DataServicesFactory.GetCertificationDataService.GetBloodworkContactByID(ID),
                    Function(ID As Integer) DataServicesFactory.GetCertificationDataService.GetBloodworkContactTimeStamp(ID))

                .AddCacheableType(GetType(LeadTestContact), 10, 10 * 60, 5, False,
                    Function(ID As Integer) DataServicesFactory.GetCertificationDataService.GetLeadTestContactByID(ID),
                    Function(ID As Integer) DataServicesFactory.GetCertificationDataService.GetLeadTestContactTimeStamp(ID))

                .AddCacheableType(GetType(Pregnancy), 10, 10 * 60, 5, False,
                    Function(ID As Integer) DataServicesFactory.GetCertificationDataService.GetPregnancyByPregnancyID(ID),
                    Function(ID As Integer) DataServicesFactory.GetCertificationDataService.GetPregnancyTimeStamp(ID))

                .AddCacheableType(GetType(PregnancyOutcome), 10, 10 * 60, 5, False,
                    Function(ID As Integer) DataServicesFactory.GetCertificationDataService.GetPregnancyOutcomeByID(ID),
                    Function(ID As Integer) DataServicesFactory.GetCertificationDataService.GetPregnancyOutcomeTimeStamp(ID))

                .AddCacheableType(GetType(IncomeContact), 10, 10 * 60, 5, False,
                    Function(ID As Integer) DataServicesFactory.GetCertificationDataService.GetIncomeContactByID(ID),
                    Function(ID As Integer) DataServicesFactory.GetCertificationDataService.GetIncomeContactTimeStamp(ID))

                .AddCacheableType(GetType(FamilyAssessmentContact), 10, 10 * 60, 5, False,
                    Function(ID As Integer) DataServicesFactory.GetCertificationDataService.GetFamilyAssessmentContact(ID),
                    Function(ID As Integer) DataServicesFactory.GetCertificationDataService.GetFamilyAssessmentContactTimeStamp(ID))

                ' Both delegates ignore ID and call parameterless service methods, so every key
                ' yields the same status and the same latest-update value. Its numbers also differ
                ' from the entity registrations: 1, then 60 * 60 * 12 = 43200, then 0.
                .AddCacheableType(GetType(BatchProcessLog), 1, 60 * 60 * 12, 0, False,
                    Function(ID As Integer) DataServicesFactory.GetRedemptionDataService.GetBatchProcessLogStatus,
                    Function(ID As Integer) DataServicesFactory.GetRedemptionDataService.GetBatchProcessLatestUpdate)

                ' Keyed by ClinicID, with the numbers 1, then 60 * 60 * 8 = 28800, then 10 * 60 =
                ' 600.
                .AddCacheableType(GetType(ClinicConfiguration), 1, 60 * 60 * 8, 10 * 60, False,
                                  Function(ClinicID As Integer) DataServicesFactory.GetCommonDataservice.GetClinicConfiguration(ClinicID),
                                  Function(ClinicID As Integer) DataServicesFactory.GetCommonDataservice.GetClinicConfigurationTimeStamp(ClinicID))

                ' Configuration is the only registration in this cache that passes True as the
                ' flag. Both of its delegates ignore ID, so every key maps to the same
                ' configuration.
                .AddCacheableType(GetType(Configuration), 2, 60 * 60 * 8, 10 * 60, True,
                    Function(ID As Integer)
                        Dim cfg As Configuration = DataServicesFactory.GetCommonDataservice.GetConfiguration
                        ' The loaded object gets LastModifiedDate from the same service method
                        ' that the second delegate calls. These are two separate calls, so the
                        ' value is read again each time rather than shared between the delegates.
                        cfg.LastModifiedDate = DataServicesFactory.GetCommonDataservice.GetConfigurationLatestUpdate
                        Return cfg
                    End Function,
                    Function(ID As Integer) DataServicesFactory.GetCommonDataservice.GetConfigurationLatestUpdate)

                ' AppUser passes 50, then 600 (the same value as 10 * 60, written as a literal),
                ' then 8. It is keyed by the user ID through the security data service.
                .AddCacheableType(GetType(AppUser), 50, 600, 8, False,
                    Function(ID As Integer) DataServicesFactory.GetSecurityDataservice.GetUser(ID),
                    Function(ID As Integer) DataServicesFactory.GetSecurityDataservice.GetAppUserTimeStamp(ID))

            End With
            ' Returning c ends the factory; the Lazy keeps this instance and hands it back from
            ' every later m_Cache.Value.
            Return c
        End Function)

    ''' <summary>
    ''' A second, independent framework holds the list registrations. Depending on the registration,
    ''' its key is TypeID, UserID, FamilyID, StateID or ClinicID. The same Lazy rules as m_Cache
    ''' apply, and building one cache never builds the other.
    ''' </summary>
    Private m_CacheList As Lazy(Of CacheFramework) = New Lazy(Of CacheFramework)(
        Function()
            Dim c As New CacheFramework
            With c
                ' FoodCategory's delegates ignore TypeID, so every key loads the full category
                ' list. FoodSubcategory below instead passes TypeID through to both calls.
                .AddCacheableListType(GetType(FoodCategory), 20, 60 * 60, 10 * 60, True,
                    Function(TypeID As Integer) DataServicesFactory.GetFoodDataService.GetAllFoodCategories,
                    Function(TypeID As Integer) DataServicesFactory.GetFoodDataService.GetFoodCategoriesLatestUpdate)
                .AddCacheableListType(GetType(FoodSubcategory), 20, 60 * 60, 10 * 60, True,
                    Function(TypeID As Integer) DataServicesFactory.GetFoodDataService.GetFoodSubcategories(TypeID),
                    Function(TypeID As Integer) DataServicesFactory.GetFoodDataService.GetFoodSubcategoriesLatestUpdate(TypeID))
                ' Food is the only registration in either cache that passes two extra arguments:
                ' True and a delegate that takes TypeID plus an AsOfDate. The fetch goes to the
                ' common data service while the timestamp goes to the food data service, both with
                ' the same TypeID. The third number here is 2 * 60 * 60 = 7200.
                .AddCacheableListType(GetType(Food), 10, 2 * 60 * 60, 10 * 60, True,
                    Function(TypeID As Integer) DataServicesFactory.GetCommonDataservice.GetFoodListForConfiguration(TypeID),
                    Function(TypeID As Integer) DataServicesFactory.GetFoodDataService.GetFoodLatestUpdate(TypeID),
                    True,
                    Function(TypeID As Integer, AsOfDate As Date) DataServicesFactory.GetCommonDataservice.GetFoodListForMerging(TypeID, AsOfDate))
                ' The fetch ignores UserID and calls NavPage.GetNavPages with no argument, while
                ' the timestamp delegate passes UserID on. Lists for different UserIDs are
                ' therefore fetched by the identical call.
                .AddCacheableListType(GetType(NavPage), 10, 60 * 60, 10 * 60, True,
                   Function(UserID As Integer) NavPage.GetNavPages,
                   Function(UserID As Integer) DataServicesFactory.GetSecurityDataservice.GetNavPageLatestUpdate(UserID))
                ' UserID 0 selects every clinic from the common service; any other value, for
                ' example 42, calls GetClinicsForUser(42). The If operator evaluates only the
                ' chosen branch, so only one service call is made. The timestamp delegate always
                ' calls GetClinicsLatestUpdate(UserID), even when UserID is 0.
                .AddCacheableListType(GetType(Clinic), 5, 60 * 60, 10 * 60, True,
                    Function(UserID As Integer) If(UserID = 0, DataServicesFactory.GetCommonDataservice.GetAllClinics, DataServicesFactory.GetSecurityDataservice.GetClinicsForUser(UserID)),
                    Function(UserID As Integer) DataServicesFactory.GetSecurityDataservice.GetClinicsLatestUpdate(UserID))
                ' Uses the same rule as Clinic, where 0 means all local agencies and any other
                ' UserID means only that user's agencies. Here too, the timestamp call always
                ' receives UserID unchanged.
                .AddCacheableListType(GetType(LocalAgency), 5, 60 * 60, 10 * 60, True,
                   Function(UserID As Integer) If(UserID = 0, DataServicesFactory.GetCommonDataservice.GetLocalAgencies, DataServicesFactory.GetSecurityDataservice.GetLocalAgenciesForUser(UserID)),
                   Function(UserID As Integer) DataServicesFactory.GetSecurityDataservice.GetLocalAgenciesLatestUpdate(UserID))
                ' The CType turns each statistics result into IEnumerable(Of ICacheableWithID), so
                ' the lambda returns that interface sequence. Registrations without the cast pass
                ' the service result straight through. From here to WeightToStature, every
                ' statistics registration ignores TypeID and uses the numbers 10, then 3600, then
                ' 600.
                .AddCacheableListType(GetType(HCToAge), 10, 60 * 60, 10 * 60, True,
                    Function(TypeID As Integer) CType(DataServicesFactory.GetCertificationDataService.GetHCToAgeStatistics, IEnumerable(Of ICacheableWithID)),
                    Function(TypeID As Integer) DataServicesFactory.GetCertificationDataService.GetHCToAgeStatisticsLatestUpdate)
                .AddCacheableListType(GetType(WHOHCToAge), 10, 60 * 60, 10 * 60, True,
                    Function(TypeID As Integer) CType(DataServicesFactory.GetCertificationDataService.GetWHOHCToAgeStatistics, IEnumerable(Of ICacheableWithID)),
                    Function(TypeID As Integer) DataServicesFactory.GetCertificationDataService.GetWHOHCToAgeStatisticsLatestUpdate)
                .AddCacheableListType(GetType(WHOWeightToAge), 10, 60 * 60, 10 * 60, True,
                        Function(TypeID As Integer) CType(DataServicesFactory.GetCertificationDataService.GetWHOWeightToAgeStatistics, IEnumerable(Of ICacheableWithID)),
                    Function(TypeID As Integer) DataServicesFactory.GetCertificationDataService.GetWHOWeightToAgeStatisticsLatestUpdate)
                .AddCacheableListType(GetType(WHOWeightToLength), 10, 60 * 60, 10 * 60, True,
                        Function(TypeID As Integer) CType(DataServicesFactory.GetCertificationDataService.GetWHOWeightToLengthStatistics, IEnumerable(Of ICacheableWithID)),
                    Function(TypeID As Integer) DataServicesFactory.GetCertificationDataService.GetWHOWeightToLengthStatisticsLatestUpdate)
                .AddCacheableListType(GetType(WHOLengthToAge), 10, 60 * 60, 10 * 60, True,
                        Function(TypeID As Integer) CType(DataServicesFactory.GetCertificationDataService.GetWHOLengthToAgeStatistics, IEnumerable(Of ICacheableWithID)),
                    Function(TypeID As Integer) DataServicesFactory.GetCertificationDataService.GetWHOLengthToAgeStatisticsLatestUpdate)
                .AddCacheableListType(GetType(WeightToAge), 10, 60 * 60, 10 * 60, True,
                    Function(TypeID As Integer) CType(DataServicesFactory.GetCertificationDataService.GetWeightToAgeStatistics, IEnumerable(Of ICacheableWithID)),
                    Function(TypeID As Integer) DataServicesFactory.GetCertificationDataService.GetWeightToAgeStatisticsLatestUpdate)
                .AddCacheableListType(GetType(WeightToGestation), 10, 60 * 60, 10 * 60, True,
                    Function(TypeID As Integer) CType(DataServicesFactory.GetCertificationDataService.GetWeightToGestationStatistics, IEnumerable(Of ICacheableWithID)),
                    Function(TypeID As Integer) DataServicesFactory.GetCertificationDataService.GetWeightToGestationStatisticsLatestUpdate)
                .AddCacheableListType(GetType(WeightToLength), 10, 60 * 60, 10 * 60, True,
                    Function(TypeID As Integer) CType(DataServicesFactory.GetCertificationDataService.GetWeightToLengthStatistics, IEnumerable(Of ICacheableWithID)),
                    Function(TypeID As Integer) DataServicesFactory.GetCertificationDataService.GetWeightToLengthStatisticsLatestUpdate)
                .AddCacheableListType(GetType(BMIToAge), 10, 60 * 60, 10 * 60, True,
                    Function(TypeID As Integer) CType(DataServicesFactory.GetCertificationDataService.GetBMIToAgeStatistics, IEnumerable(Of ICacheableWithID)),
                    Function(TypeID As Integer) DataServicesFactory.GetCertificationDataService.GetBMIToAgeStatisticsLatestUpdate)
                .AddCacheableListType(GetType(LengthToAge), 10, 60 * 60, 10 * 60, True,
                    Function(TypeID As Integer) CType(DataServicesFactory.GetCertificationDataService.GetLengthToAgeStatistics, IEnumerable(Of ICacheableWithID)),
                    Function(TypeID As Integer) DataServicesFactory.GetCertificationDataService.GetLengthToAgeStatisticsLatestUpdate)
                .AddCacheableListType(GetType(StatureToAge), 10, 60 * 60, 10 * 60, True,
                    Function(TypeID As Integer) CType(DataServicesFactory.GetCertificationDataService.GetStatureToAgeStatistics, IEnumerable(Of ICacheableWithID)),
                    Function(TypeID As Integer) DataServicesFactory.GetCertificationDataService.GetStatureToAgeStatisticsLatestUpdate)
                .AddCacheableListType(GetType(WeightToStature), 10, 60 * 60, 10 * 60, True,
                    Function(TypeID As Integer) CType(DataServicesFactory.GetCertificationDataService.GetWeightToStatureStatistics, IEnumerable(Of ICacheableWithID)),
                    Function(TypeID As Integer) DataServicesFactory.GetCertificationDataService.GetWeightToStatureStatisticsLatestUpdate)
                ' NutritionEducationTopic passes 10 * 60 = 600 and 5, where the statistics
                ' registrations above pass 60 * 60 = 3600 and 600.
                .AddCacheableListType(GetType(NutritionEducationTopic), 10, 10 * 60, 5, True,
                    Function(TypeID As Integer) CType(DataServicesFactory.GetCarePlanDataService.GetNutritionEducationTopics, IEnumerable(Of ICacheableWithID)),
                    Function(TypeID As Integer) DataServicesFactory.GetCarePlanDataService.GetNutritionEducationTopicsLatestUpdate)
                ' Level1 through Level4 share the same numbers and differ only in which finance
                ' service method they call. All four ignore TypeID.
                .AddCacheableListType(GetType(Level1), 10, 60 * 60, 5, True,
                    Function(TypeID As Integer) CType(DataServicesFactory.GetFinanceDataService.GetAllLevel1, IEnumerable(Of ICacheableWithID)),
                    Function(TypeID As Integer) DataServicesFactory.GetFinanceDataService.GetAllLevel1LatestUpdate)
                .AddCacheableListType(GetType(Level2), 10, 60 * 60, 5, True,
                    Function(TypeID As Integer) CType(DataServicesFactory.GetFinanceDataService.GetAllLevel2, IEnumerable(Of ICacheableWithID)),
                    Function(TypeID As Integer) DataServicesFactory.GetFinanceDataService.GetAllLevel2LatestUpdate)
                .AddCacheableListType(GetType(Level3), 10, 60 * 60, 5, True,
                    Function(TypeID As Integer) CType(DataServicesFactory.GetFinanceDataService.GetAllLevel3, IEnumerable(Of ICacheableWithID)),
                    Function(TypeID As Integer) DataServicesFactory.GetFinanceDataService.GetAllLevel3LatestUpdate)
                .AddCacheableListType(GetType(Level4), 10, 60 * 60, 5, True,
                    Function(TypeID As Integer) CType(DataServicesFactory.GetFinanceDataService.GetAllLevel4, IEnumerable(Of ICacheableWithID)),
                    Function(TypeID As Integer) DataServicesFactory.GetFinanceDataService.GetAllLevel4LatestUpdate)
                ' Individual is keyed by FamilyID and passes False as the flag. ToList runs the
                ' query when the fetch delegate runs, so the delegate yields a built list rather
                ' than a deferred sequence.
                .AddCacheableListType(GetType(Individual), 10, 10 * 60, 5, False,
                    Function(FamilyID As Integer) CType((DataServicesFactory.GetFamilyDataservice.GetIndividuals(FamilyID)).ToList, IEnumerable(Of ICacheableWithID)),
                    Function(FamilyID As Integer) DataServicesFactory.GetFamilyDataservice.GetIndividualsTimeStamp(FamilyID))
                ' From County through AdjunctProgram, every registration passes 1 as its first
                ' number and ignores TypeID. Each one materializes its result with ToList before
                ' the cast, so any TypeID returns the same whole table.
                .AddCacheableListType(GetType(County), 1, 60 * 60, 10 * 60, True,
                    Function(TypeID As Integer) CType(DataServicesFactory.GetCommonDataservice.GetAllCounties.ToList, IEnumerable(Of ICacheableWithID)),
                    Function(TypeID As Integer) DataServicesFactory.GetCommonDataservice.GetAllCountiesLatestUpdate)
                .AddCacheableListType(GetType(WICElementRangeValidation), 1, 60 * 60, 10 * 60, True,
                    Function(TypeID As Integer) CType((DataServicesFactory.GetCertificationDataService.GetWICElementRangeValidations()).ToList, IEnumerable(Of ICacheableWithID)),
                    Function(TypeID As Integer) DataServicesFactory.GetCertificationDataService.GetWICElementRangeValidationsLatestUpdate)
                .AddCacheableListType(GetType(WICElementThreshold), 1, 60 * 60, 10 * 60, True,
                    Function(TypeID As Integer) CType((DataServicesFactory.GetCertificationDataService.GetWICElementThresholds()).ToList, IEnumerable(Of ICacheableWithID)),
                    Function(TypeID As Integer) DataServicesFactory.GetCertificationDataService.GetWICElementThresholdsLatestUpdate)
                .AddCacheableListType(GetType(RiskFactor), 1, 60 * 60, 10 * 60, True,
                    Function(TypeID As Integer) CType((DataServicesFactory.GetCertificationDataService.GetRiskFactors()).ToList, IEnumerable(Of ICacheableWithID)),
                    Function(TypeID As Integer) DataServicesFactory.GetCertificationDataService.GetRiskFactorsLatestUpdate)
                .AddCacheableListType(GetType(RiskCode), 1, 60 * 60, 10 * 60, True,
                    Function(TypeID As Integer) CType(DataServicesFactory.GetCertificationDataService.GetRiskCodes().ToList, IEnumerable(Of ICacheableWithID)),
                    Function(TypeID As Integer) DataServicesFactory.GetCertificationDataService.GetRiskCodesLatestUpdate)
                .AddCacheableListType(GetType(Tormevo.Model.Lookup.AnemiaCutOff), 1, 60 * 60, 10 * 60, True,
                    Function(TypeID As Integer) CType(DataServicesFactory.GetCertificationDataService.GetAnemiaCutOffs().ToList, IEnumerable(Of ICacheableWithID)),
                    Function(TypeID As Integer) DataServicesFactory.GetCertificationDataService.GetAnemiaCutOffsLatestUpdate)
                .AddCacheableListType(GetType(IncomeEligibilityAmount), 1, 60 * 60, 10 * 60, True,
                    Function(TypeID As Integer) CType(DataServicesFactory.GetCertificationDataService.GetCurrentIncomeEligibilities().ToList, IEnumerable(Of ICacheableWithID)),
                    Function(TypeID As Integer) DataServicesFactory.GetCertificationDataService.GetIncomeEligibilitiesLatestUpdate)
                .AddCacheableListType(GetType(SelfDeclaredIncomeRange), 1, 60 * 60, 10 * 60, True,
                    Function(TypeID As Integer) CType(DataServicesFactory.GetCertificationDataService.GetSelfDeclaredIncomeRanges().ToList, IEnumerable(Of ICacheableWithID)),
                    Function(TypeID As Integer) DataServicesFactory.GetCertificationDataService.GetSelfDeclaredIncomeRangesLatestUpdate)
                .AddCacheableListType(GetType(AdjunctProgram), 1, 60 * 60, 10 * 60, True,
                    Function(TypeID As Integer) CType(DataServicesFactory.GetCertificationDataService.GetAdjunctPrograms().ToList, IEnumerable(Of ICacheableWithID)),
                    Function(TypeID As Integer) DataServicesFactory.GetCertificationDataService.GetAdjunctProgramsLatestUpdate)
                ' ZipCode lists are scoped by StateID, which both delegates pass to the common
                ' data service. The result is used without a cast or ToList.
                .AddCacheableListType(GetType(ZipCode), 1, 60 * 60, 10 * 60, True,
                  Function(StateID As Integer) DataServicesFactory.GetCommonDataservice.GetStateZipcodes(StateID),
                    Function(StateID As Integer) DataServicesFactory.GetCommonDataservice.GetStateZipcodesLatestUpdate(StateID))
                ' Holiday, AppointmentType and ClinicHoursOfOperation are scoped per ClinicID.
                ' Together with Individual, they are the list registrations that pass False as the
                ' flag.
                .AddCacheableListType(GetType(Holiday), 10, 60 * 60, 10 * 60, False,
                    Function(ClinicID As Integer) DataServicesFactory.GetAppointmentDataService.GetAllClinicHolidays(ClinicID),
                    Function(ClinicID As Integer) DataServicesFactory.GetAppointmentDataService.GetAllClinicHolidaysLatestUpdate(ClinicID))
                .AddCacheableListType(GetType(AppointmentType), 20, 60 * 60, 10 * 60, False,
                    Function(ClinicID As Integer) DataServicesFactory.GetAppointmentDataService.GetAllAppointmentTypes(ClinicID),
                    Function(ClinicID As Integer) DataServicesFactory.GetAppointmentDataService.GetAllAppointmentTypesLatestUpdate(ClinicID))
                .AddCacheableListType(GetType(ClinicHoursOfOperation), 10, 60 * 60, 10 * 60, False,
                    Function(ClinicID As Integer) DataServicesFactory.GetAppointmentDataService.GetCurrentYearClinicHoursOfOperation(ClinicID),
                    Function(ClinicID As Integer) DataServicesFactory.GetAppointmentDataService.GetCurrentYearClinicHoursOfOperationLatestUpdate(ClinicID))
                ' Both delegates call shared methods on FoodSubcategoryAuthorization itself rather
                ' than on a data service. The third number is 60 * 60 * 2 = 7200.
                .AddCacheableListType(GetType(FoodSubcategoryAuthorization), 20, 60 * 60 * 2, 10 * 60, True,
                    Function(TypeID As Integer) FoodSubcategoryAuthorization.GetSubcatAuthorizations(TypeID),
                    Function(TypeID As Integer) FoodSubcategoryAuthorization.GetSubcatAuthorizationsLatestUpdate(TypeID))
            End With
            ' The Lazy stores this instance, and every later m_CacheList.Value returns it.
            Return c
        End Function)


    ''' <summary>
    ''' Covers only the single-item cache; the list cache is not included.
    ''' </summary>
    Public ReadOnly Property CachedItems() As List(Of ModelBase)
        Get
            ' ConvertAll builds a new List(Of ModelBase) on every read. Adding or removing entries
            ' in the returned list therefore never changes the cache's own list.
            Return m_Cache.Value.CachedItemsWithID.ConvertAll(Of ModelBase)(AddressOf ConvertICacheableWithIDToModelBase)
        End Get
    End Property

    ''' <summary>
    ''' Converter used by CachedItems: it unwraps a CachedItemWithID to its Item and returns that as
    ''' ModelBase.
    ''' </summary>
    Public Function ConvertICacheableWithIDToModelBase(ByVal Input As CacheFramework.CachedItemWithID) As ModelBase
        Return Input.Item
    End Function

    ''' <summary>
    ''' Forwards to the single-item framework with T limited to ModelBase. If m_Cache has not been
    ''' built yet, this call builds it first.
    ''' </summary>
    Public Function Retrieve(Of T As ModelBase)(ByVal ID As Integer) As T
        Return m_Cache.Value.Retrieve(Of T)(ID)
    End Function

    Public Function RetrieveList(Of T As ModelBase)(ByVal TypeID As Integer) As List(Of T)
        ' Each call builds a new List(Of T) from the list cache's result for TypeID. CType casts
        ' each element to T and throws InvalidCastException if an element is not a T. For example,
        ' RetrieveList(Of Holiday)(clinicID) returns the Holiday entries the list cache gives back
        ' for that ClinicID.
        Return m_CacheList.Value.RetrieveList(Of T)(TypeID).Select(Of T)(Function(o) CType(o, T)).ToList
    End Function

    Public Function RetrieveFromList(Of T As ModelBase)(ByVal TypeID As Integer, ByVal ID As Integer) As T
        ' Scans the whole list for TypeID and keeps the elements whose ID equals ID.
        ' SingleOrDefault returns Nothing when none match and throws InvalidOperationException
        ' when two or more do. For example, RetrieveFromList(Of RiskCode)(0, 12) walks the full
        ' risk code list, since that fetch ignores TypeID, and returns the entry with ID 12.
        Return m_CacheList.Value.RetrieveList(Of T)(TypeID).Where(Function(o) o.ID = ID).Select(Of T)(Function(o) CType(o, T)).SingleOrDefault
    End Function

    ''' <summary>
    ''' Forwards to the single-item cache only. Lists held in m_CacheList are not touched here;
    ''' RemoveList is the only member that removes list entries.
    ''' </summary>
    Public Sub Add(ByVal Value As ModelBase)
        m_Cache.Value.Add(Value)
    End Sub

    ''' <summary>
    ''' All three Remove overloads forward to m_Cache. They remove by the object itself, by the
    ''' object with an explicit ID, or by type and integer key when no instance is at hand.
    ''' </summary>
    Public Sub Remove(ByVal Value As ModelBase)
        m_Cache.Value.Remove(Value)
    End Sub

    ''' <summary>
    ''' The explicit ID is passed alongside the object, so the removal uses that key as given.
    ''' </summary>
    Public Sub Remove(ByVal Value As ModelBase, ByVal ID As Integer)
        m_Cache.Value.Remove(Value, ID)
    End Sub

    ''' <summary>
    ''' Use this overload when no instance is at hand. typeID is the same kind of integer that the
    ''' registration's delegates receive, for example a ClinicID for ClinicConfiguration.
    ''' </summary>
    Public Sub Remove(ByVal type As Type, ByVal typeID As Integer)
        m_Cache.Value.Remove(type, typeID)
    End Sub

    ''' <summary>
    ''' The key matches the integer that the list registration's delegates take. For example,
    ''' RemoveList(GetType(Holiday), clinicID) targets the holiday list for that clinic.
    ''' </summary>
    Public Sub RemoveList(ByVal type As Type, ByVal typeID As Integer)
        m_CacheList.Value.RemoveList(type, typeID)
    End Sub

    ''' <summary>
    ''' Forwards only to the single-item cache, so m_CacheList is not asked to delete anything.
    ''' Calling it builds m_Cache first if it has not been built yet.
    ''' </summary>
    Public Sub DeleteIsolatedStorage()
        m_Cache.Value.DeleteIsolatedStorage()
    End Sub

End Module
