' Builds a string-to-string map of vendor facts, keyed by angle-bracket tags such as "<V_NAME>",
' behind the ICommunicationDataDictionary interface. CommonDataDictionary.PopulateValues loads the
' vendor whose ID was given to the constructor and writes the shared tags. As its last step it
' calls the abstract PopulateExtendedValues, so each subclass adds its own tags after the common
' ones are in place. Subclasses carry an optional extra ID (an appeal, an authorization step or a
' food basket) that their override reads. Values go in either by the indexer, which replaces an
' existing key, or by Add, which on a standard Dictionary fails if the key is already present.
Imports System.Text

Public MustInherit Class CommonDataDictionary
    Implements ICommunicationDataDictionary

    ''' <summary>
    ''' Set once by the constructor. PopulateValues and subclass overrides both read it, so every
    ''' lookup in one population run concerns the same vendor.
    ''' </summary>
    Protected m_VendorID As Integer

    ''' <summary>
    ''' Called exactly once, as the final step of PopulateValues, with the same dictionary. An
    ''' override therefore sees every common tag already written. It must not Add a key the base
    ''' already added, because that would fail on a standard Dictionary.
    ''' </summary>
    Protected MustOverride Sub PopulateExtendedValues(Dictionary As System.Collections.Generic.IDictionary(Of String, String))

    Public Sub New(VendorID As Integer)
        m_VendorID = VendorID
    End Sub

    ''' <summary>
    ''' Each block checks the part of the vendor it reads for Nothing, so a missing part leaves its
    ''' tags out of the dictionary rather than writing blanks. Templates consuming the map must
    ''' tolerate absent keys. Calling this twice on one dictionary would repeat the Add calls, so
    ''' pass a fresh dictionary each time.
    ''' </summary>
    Public Overridable Sub PopulateValues(Dictionary As System.Collections.Generic.IDictionary(Of String, String)) Implements ICommunicationDataDictionary.PopulateValues

        Dim Vendor As New Vendor
        ' The instance created on the line above is discarded and replaced by the lookup result.
        ' No Nothing check follows, so GetVendor must return a vendor for m_VendorID, or the next
        ' line fails.
        Vendor = Model.Vendor.GetVendor(m_VendorID)

        Dictionary("<V_NAME>") = Vendor.Name

        ' Stays Nothing when there is no current physical address. It is reused below as the
        ' fallback for the mailing-address tag, so that tag can end up holding Nothing.
        Dim VendorPhysicalAddress As String = Nothing
        If Not Vendor.CurrentPhysicalAddress Is Nothing Then
            VendorPhysicalAddress = Vendor.CurrentPhysicalAddress.StreetAddress1
            If Not Vendor.CurrentPhysicalAddress.StreetAddress2 Is Nothing AndAlso Vendor.CurrentPhysicalAddress.StreetAddress2.Length > 0 Then
                VendorPhysicalAddress &= vbCrLf & Vendor.CurrentPhysicalAddress.StreetAddress2
            End If
            VendorPhysicalAddress &= vbCrLf & Vendor.CurrentPhysicalAddress.City & ", " & Vendor.CurrentPhysicalAddress.State.Abbreviation & " " & Vendor.CurrentPhysicalAddress.ZipCode

            Dictionary("<V_PHY_ADDR>") = VendorPhysicalAddress
        End If


        If Not Vendor.MailingAddress Is Nothing Then
            Dim VendorMailingAddress = Vendor.MailingAddress.StreetAddress1
            If Not Vendor.MailingAddress.StreetAddress2 Is Nothing AndAlso Vendor.MailingAddress.StreetAddress2.Length > 0 Then
                VendorMailingAddress &= vbCrLf & Vendor.MailingAddress.StreetAddress2
            End If
            VendorMailingAddress &= vbCrLf & Vendor.MailingAddress.City & ", " & Vendor.MailingAddress.State.Abbreviation & " " & Vendor.MailingAddress.ZipCode

            Dictionary("<V_MAILING_ADDR>") = VendorMailingAddress
        Else
            ' Without a separate mailing address, the mailing tag repeats the physical address
            ' built above.
            Dictionary("<V_MAILING_ADDR>") = VendorPhysicalAddress
        End If

        If Not Vendor.Phone Is Nothing Then
            Dictionary.Add("<V_PHONE>", Framework.Formatting.US.FormatPhoneNumber(Vendor.Phone.Number))
        End If

        If Not Vendor.FaxNumber Is Nothing Then
            Dictionary.Add("<V_FAX>", Framework.Formatting.US.FormatPhoneNumber(Vendor.FaxNumber.Number))
        End If

        ' Picks the first contact flagged IsPrimary, in collection order. If none is flagged, the
        ' result is Nothing and every contact tag is skipped. If several are flagged, only the
        ' first counts.
        Dim VendorContact = Vendor.VendorContactPersons.Where(Function(pc) pc.IsPrimary = True).FirstOrDefault

        If Not VendorContact Is Nothing Then
            If Not VendorContact.Person Is Nothing Then
                Dictionary.Add("<V_CONTACT_NAME>", VendorContact.Person.FullName)
                Dictionary.Add("<V_CONTACT_EMAIL>", VendorContact.Person.EmailAddress)
            End If
            ' The title is added whenever a primary contact exists, even when its Person is
            ' Nothing and the name and email tags were skipped.
            Dictionary.Add("<V_CONTACT_TITLE>", VendorContact.Title)
            If Not VendorContact.Phone Is Nothing Then
                Dictionary.Add("<V_CONTACT_PHONE>", Framework.Formatting.US.FormatPhoneNumber(VendorContact.Phone.Number))
            End If
        End If

        If Not Vendor.CurrentPhysicalAddress Is Nothing Then
            ' The county list is filtered in memory by the address's CountyID. SingleOrDefault
            ' yields Nothing when nothing matches, which skips the tag, and throws if two counties
            ' share the ID.
            Dim VendorCounty = County.GetAllCounties.Where(Function(_Item) _Item.ID = Vendor.CurrentPhysicalAddress.CountyID).SingleOrDefault

            If Not VendorCounty Is Nothing Then
                Dictionary.Add("<V_LOC_COUNTY>", VendorCounty.CountyName)
            End If

            If Not Vendor.CurrentPhysicalAddress.City Is Nothing Then
                Dictionary.Add("<V_LOC_CITY>", Vendor.CurrentPhysicalAddress.City)
            End If
        End If

        If Not Vendor.VendorStoreType Is Nothing Then
            Dictionary.Add("<V_STORE_TYPE>", Vendor.VendorStoreType.Name)
        End If

        If Not Vendor.CurrentVendorAuthorization Is Nothing Then
            ' The application date is written unconditionally once an authorization exists. The
            ' effective and expiration dates are optional and are checked for HasValue first.
            Dictionary.Add("<V_AUTH_INIT_SDATE>", Vendor.CurrentVendorAuthorization.ApplicationDate.ToShortDateString)

            If Vendor.CurrentVendorAuthorization.EffectiveDate.HasValue Then
                ' The value is unwrapped so this key uses the short-date format, like the
                ' short-date keys around it.
                Dictionary.Add("<V_AUTH_CURR_SDATE>", Vendor.CurrentVendorAuthorization.EffectiveDate.Value.ToShortDateString)
            End If

            If Vendor.CurrentVendorAuthorization.ExpirationDate.HasValue Then
                Dictionary.Add("<V_AUTH_EDATE>", Vendor.CurrentVendorAuthorization.ExpirationDate.ToString)
            End If

            ' The status name is read without a Nothing check on VendorAuthorizationStatus, so a
            ' current authorization is expected to carry its status.
            Dictionary.Add("<V_STATUS>", Vendor.CurrentVendorAuthorization.VendorAuthorizationStatus.Name)
        End If

        ' Owners are reloaded from the model, replacing whatever the vendor object held, so the
        ' owner tags reflect this query.
        Vendor.VendorOwners = Model.Vendor.GetVendorOwners(Vendor.ID)

        If Not Vendor.VendorOwners Is Nothing AndAlso Vendor.VendorOwners.Count > 0 Then
            ' Only the first owner, in returned order, is reported. PercentOwned gets a "%"
            ' suffix, so 50 becomes "50%".
            Dim OwnerInfo = (From _item In Vendor.VendorOwners Select _item).First

            Dictionary.Add("<V_OWN_NAME>", OwnerInfo.Person.FullName)
            Dictionary.Add("<V_OWN_PERCENT>", OwnerInfo.PercentOwned.ToString & "%")
        End If

        If Not Vendor.FederalTaxId Is Nothing Then
            Dictionary.Add("<V_FEIN>", Vendor.FederalTaxId)
        End If

        If Not Vendor.VendorSNAPId Is Nothing Then
            Dictionary.Add("<V_SNAP_ID>", Vendor.VendorSNAPId)
        End If

        If Not Vendor.VendorParent Is Nothing Then
            ' The parent is reloaded by VendorParentID once the navigation property shows one
            ' exists. Every parent tag below reads this reloaded object.
            Vendor.VendorParent = VendorParent.GetVendorParent(Vendor.VendorParentID)

            Dictionary.Add("<V_PARENT_NAME>", Vendor.VendorParent.Name)

            If Vendor.VendorParent.VendorContactPersons Is Nothing OrElse Vendor.VendorParent.VendorContactPersons.Count = 0 Then

            End If

            ' The If() guards a Nothing contact collection. Otherwise the first primary contact is
            ' chosen, as for the vendor itself.
            Dim ParentContact = If(Vendor.VendorParent.VendorContactPersons Is Nothing, Nothing, Vendor.VendorParent.VendorContactPersons.Where(Function(pc) pc.IsPrimary = True).FirstOrDefault)

            If Not ParentContact Is Nothing Then
                If Not ParentContact.Person Is Nothing Then
                    Dictionary.Add("<V_PARENT_CONTACT>", ParentContact.Person.FullName)
                End If
                Dictionary.Add("<V_PARENT_TITLE>", ParentContact.Title)
            End If

            If Not Vendor.VendorParent.PhysicalAddress Is Nothing Then
                Dim ParentPhysicalAddress = Vendor.VendorParent.PhysicalAddress.StreetAddress1
                If Not Vendor.VendorParent.PhysicalAddress.StreetAddress2 Is Nothing AndAlso Vendor.VendorParent.PhysicalAddress.StreetAddress2.Length > 0 Then
                    ParentPhysicalAddress &= vbCrLf & Vendor.VendorParent.PhysicalAddress.StreetAddress2
                End If
                ParentPhysicalAddress &= vbCrLf & Vendor.VendorParent.PhysicalAddress.City & ", " & Vendor.VendorParent.PhysicalAddress.State.Abbreviation & " " & Vendor.VendorParent.PhysicalAddress.ZipCode

                ' Uses the indexer rather than Add, so any existing parent-address value is
                ' replaced instead of causing a duplicate-key failure.
                Dictionary("<V_PARENT_ADDR>") = ParentPhysicalAddress

            End If

            If Not Vendor.VendorParent.OfficePhone Is Nothing Then
                Dictionary.Add("<V_PARENT_PHONE>", Framework.Formatting.US.FormatPhoneNumber(Vendor.VendorParent.OfficePhone.Number))
            End If

            If Not Vendor.VendorParent.OfficeFax Is Nothing Then
                Dictionary.Add("<V_PARENT_FAX>", Framework.Formatting.US.FormatPhoneNumber(Vendor.VendorParent.OfficeFax.Number))
            End If

            ' Written without a Nothing check, so this tag can hold Nothing when the parent has no
            ' office email.
            Dictionary.Add("<V_PARENT_EMAIL>", Vendor.VendorParent.OfficeEmailAddress)

        End If

        ' The geographic area needs both county ID and zip code, so it is only looked up when a
        ' physical address exists. Otherwise the result is Nothing and the tag is skipped.
        Dim VendorGeographicArea = If(Vendor.CurrentPhysicalAddress Is Nothing, Nothing, GeographicArea.DetermineGeographicArea(Vendor.CurrentPhysicalAddress.CountyID, Vendor.CurrentPhysicalAddress.ZipCode))

        If Not VendorGeographicArea Is Nothing Then
            Dictionary.Add("<V_GEO_AREA>", VendorGeographicArea.Name)
        End If

        Dim VendorPeerGroup = Model.Vendor.GetCurrentPeerGroupAssignment(Vendor.ID)

        If Not VendorPeerGroup Is Nothing Then
            Dictionary.Add("<V_PEER_GROUP>", VendorPeerGroup.PeerGroup.Name)
            ' EffectiveDate is unwrapped with .Value without HasValue, so any current peer-group
            ' assignment is expected to carry an effective date.
            Dictionary.Add("<V_PEER_GROUP_SDATE>", VendorPeerGroup.EffectiveDate.Value.ToShortDateString)
        End If

        If Not Vendor.ApplicationId Is Nothing Then
            Dictionary.Add("<V_ID>", Vendor.ApplicationId)
        End If

        If Not Vendor.WicId Is Nothing Then
            Dictionary.Add("<V_WIC>", Vendor.WicId)
        End If

        If Not Vendor.CurrentVendorOperation Is Nothing Then
            ' The "{0:C}" format renders the nullable's underlying value as currency in the
            ' current culture. For example, 1234.5 under en-US gives "$1,234.50".
            If Vendor.CurrentVendorOperation.ActualSNAPSales.HasValue Then Dictionary.Add("<V_SNAP_TOTAL_ACTUAL>", String.Format("{0:C}", Vendor.CurrentVendorOperation.ActualSNAPSales))
            If Vendor.CurrentVendorOperation.ProjectedSNAPSales.HasValue Then Dictionary.Add("<V_SNAP_TOTAL_PROJ>", String.Format("{0:C}", Vendor.CurrentVendorOperation.ProjectedSNAPSales))
            If Vendor.CurrentVendorOperation.ActualTotalSales.HasValue Then Dictionary.Add("<V_FOOD_TOTAL_ACTUAL>", String.Format("{0:C}", Vendor.CurrentVendorOperation.ActualTotalSales))
            If Vendor.CurrentVendorOperation.ProjectedTotalSales.HasValue Then Dictionary.Add("<V_FOOD_TOTAL_PROJ>", String.Format("{0:C}", Vendor.CurrentVendorOperation.ProjectedTotalSales))

            ' These operation tags are written whenever an operation record exists, with no
            ' per-field check.
            Dictionary.Add("<V_NUM_REG>", Vendor.CurrentVendorOperation.NumberOfRegisters.ToString)

            If Vendor.CurrentVendorOperation.FormulaSupplierID.HasValue Then
                ' The supplier returned by ID is used without a Nothing check, so a set
                ' FormulaSupplierID must resolve to a supplier.
                Dim FormulaSource = FormulaSupplier.GetFormulaSupplierByID(Vendor.CurrentVendorOperation.FormulaSupplierID.Value)

                Dictionary.Add("<V_FORMULA_SRC>", FormulaSource.Name)

                If Not FormulaSource.Address Is Nothing Then
                    Dim FormulaSourceAddress = FormulaSource.Address.StreetAddress1
                    If Not FormulaSource.Address.StreetAddress2 Is Nothing Then
                        FormulaSourceAddress &= vbCrLf & FormulaSource.Address.StreetAddress2
                    End If
                    FormulaSourceAddress &= vbCrLf & FormulaSource.Address.City & ", " & FormulaSource.Address.State.Abbreviation & " " & FormulaSource.Address.ZipCode

                    Dictionary.Add("<V_FORMULA_SRC_ADDR>", FormulaSourceAddress)
                End If
            End If

            If Not Vendor.CurrentVendorOperation.SecondaryFormulaSupplier Is Nothing Then
                Dictionary.Add("<V_FORMULA_OTHER>", Vendor.CurrentVendorOperation.SecondaryFormulaSupplier.ToString)
            End If

            If Vendor.CurrentVendorOperation.GrocerySupplierID.HasValue Then
                ' Same in-memory lookup pattern as the county. No match skips the tag, and two
                ' suppliers with the same ID would make SingleOrDefault throw.
                Dim GrocerySource = GrocerySupplier.GetAllGrocerySuppliers.Where(Function(_Item) _Item.ID = Vendor.CurrentVendorOperation.GrocerySupplierID.Value).SingleOrDefault

                If Not GrocerySource Is Nothing Then
                    Dictionary.Add("<V_GROCERY_SRC>", GrocerySource.Name)
                End If
            End If

            If Vendor.CurrentVendorOperation.IsCompliantWithUnemployment.HasValue Then
                ' ToString on the nullable Boolean gives "True" or "False". The HasValue guard
                ' keeps an unset value from producing an empty tag.
                Dictionary.Add("<V_COMPLIANT>", Vendor.CurrentVendorOperation.IsCompliantWithUnemployment.ToString)
            End If

            Dictionary.Add("<V_SQ_FOOT>", Vendor.CurrentVendorOperation.SquareFootage.ToString)
            Dictionary.Add("<V_HAVE_SCANNER>", Vendor.CurrentVendorOperation.HasScanningCapability.ToString)
            Dictionary.Add("<V_AUTH_OTHER_STATE>", Vendor.CurrentVendorOperation.IsAuthorizedByOtherStates.ToString)

            ' GetValueOrDefault treats an unset value as False, so this tag is always present,
            ' reading "No" unless the flag is explicitly True.
            If Vendor.CurrentVendorOperation.WICSalesMoreThan50Percent.GetValueOrDefault Then
                Dictionary.Add("<V_IS_50P>", "Yes")
            Else
                Dictionary.Add("<V_IS_50P>", "No")
            End If

        End If

        ' Bank details come from a separate lookup keyed by m_VendorID rather than from the loaded
        ' vendor object.
        Dim VBankInfo = VendorBankInfo.GetVendorBankInfo(m_VendorID)

        If Not VBankInfo Is Nothing Then
            Dictionary.Add("<V_BANK>", VBankInfo.BankName)
        End If

        If Not Vendor.LocalAgency Is Nothing Then
            Dictionary.Add("<V_LA_NAME>", Vendor.LocalAgency.LocalAgencyName)

            If Not Vendor.LocalAgency.Telephone Is Nothing Then
                ' Unlike the other phone tags, this number is written as stored, without
                ' FormatPhoneNumber.
                Dictionary.Add("<V_LA_PHONE>", Vendor.LocalAgency.Telephone.Phone.Number)
            End If

            If Not Vendor.LocalAgency.EmailAddress Is Nothing Then
                Dictionary.Add("<V_LA_EMAIL>", Vendor.LocalAgency.EmailAddress)
            End If

            If Not Vendor.LocalAgency.ContactPerson Is Nothing AndAlso Not Vendor.LocalAgency.ContactPerson.Person Is Nothing Then

                Dictionary.Add("<V_LA_CONTACT>", Vendor.LocalAgency.ContactPerson.Person.FullName)

            End If

        End If

        ' Risk level depends only on the authorization status ID: status 3 gives "Pending" and
        ' every other status, or no current authorization, gives the literal "4".
        If Not Vendor.CurrentVendorAuthorization Is Nothing AndAlso Vendor.CurrentVendorAuthorization.VendorAuthorizationStatusID = 3 Then
            Dictionary.Add("<V_RISKLEVEL>", "Pending")
        Else
            Dictionary.Add("<V_RISKLEVEL>", "4")
        End If

        Dim VendorPriceSurvey = New PriceSurvey

        ' The New instance above is replaced by the lookup result. If no current survey is found,
        ' the survey-date tag is skipped.
        VendorPriceSurvey = PriceSurvey.GetCurrentPriceSurvey(Vendor.ID, Nothing)

        If Not VendorPriceSurvey Is Nothing Then
            Dictionary.Add("<V_SURVEY_SUBDATE>", VendorPriceSurvey.SurveyDate.ToShortDateString)
        End If

        ' Runs last so subclass tags are added after, and can rely on, the complete set of common
        ' tags.
        PopulateExtendedValues(Dictionary)
    End Sub

End Class

''' <summary>
''' Adds appeal tags for one optional appeal ID. With no ID, only the common vendor tags are
''' produced.
''' </summary>
Public Class AppealOutcomeNotificationDataDictionary
    Inherits CommonDataDictionary

    Protected m_VendorAppealID As Integer?

    Public Sub New(VendorID As Integer, VendorAppealID As Integer?)
        MyBase.New(VendorID)

        Me.m_VendorAppealID = VendorAppealID
    End Sub

    Protected Overrides Sub PopulateExtendedValues(Dictionary As Collections.Generic.IDictionary(Of String, String))

        If m_VendorAppealID.HasValue Then
            ' The appeal is loaded without a Nothing check, so a supplied ID must resolve to an
            ' existing appeal.
            Dim appeal = VendorAppeal.GetVendorAppeal(m_VendorAppealID.Value)

            If appeal.VendorAppealOutcome IsNot Nothing Then
                If appeal.VendorAppealOutcome.Name IsNot Nothing Then
                    Dictionary.Add("<V_APPEAL_OUTCOME>", appeal.VendorAppealOutcome.Name)
                End If

                ' Checked only inside the outcome block, so the status tag appears only when an
                ' outcome exists. VendorAppealStatus is read without a Nothing check.
                If appeal.VendorAppealStatus.Name IsNot Nothing Then
                    Dictionary.Add("<V_APPEAL_STATUS>", appeal.VendorAppealStatus.Name)
                End If
            End If

            Dictionary.Add("<V_APPEAL_REQ_DATE>", appeal.RequestedDate.ToShortDateString())

            If appeal.VendorAppealHearings.Any() Then

                ' The Any() guard keeps Last from throwing on an empty sequence. "Last" means last
                ' in collection order, not latest by ScheduledDate.
                Dim appealHearing = (From _item In appeal.VendorAppealHearings
                                     Select _item).Last

                Dictionary.Add("<V_APPEAL_HEAR_DATE>", appealHearing.ScheduledDate.ToShortDateString())
                Dictionary.Add("<V_APPEAL_HEAR_LOC>", appealHearing.Location)
                Dictionary.Add("<V_APPEAL_ADJUCTR_ID>", appealHearing.OfficerID)
                Dictionary.Add("<V_APPEAL_ADJUCTR>", appealHearing.OfficerFirstName & " " & appealHearing.OfficerLastName)
            End If

            ' No emptiness guard here: Last throws on an empty sequence, so every appeal reaching
            ' this line must have at least one representative.
            Dim appealRepresentative = (From _item In appeal.VendorRepresentatives
                                        Select _item).Last

            Dictionary.Add("<V_APPEAL_CONTACT>", appealRepresentative.FullName)
            If appealRepresentative.Title IsNot Nothing Then
                Dictionary.Add("<V_APPEAL_CONTACT_TITLE>", appealRepresentative.Title)
            End If

            If appealRepresentative.Address IsNot Nothing Then
                ' Each part present is followed by AppendLine, so the text always ends with a
                ' newline. The city line separates state and zip with ", ", for example "C, S, Z",
                ' unlike the base class's "C, S Z".
                Dim appealRepresentativeAddress = New Text.StringBuilder()

                If appealRepresentative.Address.StreetAddress1 IsNot Nothing Then
                    appealRepresentativeAddress.Append(appealRepresentative.Address.StreetAddress1) _
                        .AppendLine()
                End If

                If appealRepresentative.Address.StreetAddress2 IsNot Nothing Then
                    appealRepresentativeAddress.Append(appealRepresentative.Address.StreetAddress2) _
                        .AppendLine()
                End If

                If appealRepresentative.Address.City IsNot Nothing Then
                    appealRepresentativeAddress.Append(appealRepresentative.Address.City & ", " _
                                                       & appealRepresentative.Address.State.Abbreviation & ", " _
                                                       & appealRepresentative.Address.ZipCode) _
                        .AppendLine()
                End If

                Dictionary.Add("<V_APPEAL_CONTACT_ADDR>", appealRepresentativeAddress.ToString())
            End If

            If appealRepresentative.Phone IsNot Nothing Then
                Dictionary.Add("<V_APPEAL_CONTACT_PHONE>", appealRepresentative.Phone.Number)
            End If

            If appealRepresentative.EmailAddress IsNot Nothing Then
                Dictionary.Add("<V_APPEAL_CONTACT_EMAIL>", appealRepresentative.EmailAddress)
            End If

            ' Collects one InvestigationSummeryDetail per inventory audit, then one per compliance
            ' buy. Audits therefore always precede buys in the final list.
            Dim investigationDetails = New List(Of InvestigationSummeryDetail)()
            Dim investigationId = appeal.InvestigationID
            Dim appealInvestigation As Investigation
            Dim investigationUser As AppUser

            If investigationId IsNot Nothing Then
                appealInvestigation = Investigation.GetInvestigation(investigationId.Value)

                For Each audit In appealInvestigation.InventoryAudits
                    Dim investigationDetail = New InvestigationSummeryDetail()

                    investigationDetail.Action = "Inventory Audit"
                    If audit.InventoryAuditAssessment IsNot Nothing Then
                        investigationDetail.Assessment = audit.InventoryAuditAssessment.Name
                    End If
                    If audit.CompletedDate IsNot Nothing Then
                        investigationDetail.CompletedDate = audit.CompletedDate.Value.ToShortDateString()
                    End If

                    If audit.CompletedByAppUserID IsNot Nothing Then
                        ' One user lookup per audit with a completing user. The shared
                        ' investigationUser variable is simply overwritten each time.
                        investigationUser = AppUser.GetUser(audit.CompletedByAppUserID.Value)
                        investigationDetail.CompletedBy = investigationUser.UserName
                    End If

                    Dim detailViolations = audit.GetAssessedVendorViolations()

                    ' Each assessed violation becomes a DetailViolation. Its description comes
                    ' from a separate Violation lookup by ViolationID, one query per violation.
                    For Each assessedViolation In detailViolations
                        Dim detailViolationItem = New DetailViolation()

                        detailViolationItem.ActionDate = assessedViolation.Date.ToShortDateString()
                        detailViolationItem.Actions = assessedViolation.AssessmentSummary
                        detailViolationItem.Overturned = assessedViolation.OverrideReason
                        Dim violationRecord = Violation.GetViolation(assessedViolation.ViolationID)
                        detailViolationItem.Violation = violationRecord.ShortDescription


                        investigationDetail.DetailViolations.Add(detailViolationItem)
                    Next

                    investigationDetails.Add(investigationDetail)
                Next

                ' Mirrors the audit loop for compliance buys, producing detail entries in the same
                ' shape.
                For Each buy In appealInvestigation.ComplianceBuys
                    Dim investigationDetail = New InvestigationSummeryDetail()

                    investigationDetail.Action = "Compliance Buy"
                    If buy.ComplianceBuyAssessment IsNot Nothing Then
                        investigationDetail.Assessment = buy.ComplianceBuyAssessment.Name
                    End If
                    If buy.CompletedDate IsNot Nothing Then
                        investigationDetail.CompletedDate = buy.CompletedDate.Value.ToShortDateString()
                    End If

                    If buy.CompletedByAppUserID IsNot Nothing Then
                        investigationUser = AppUser.GetUser(buy.CompletedByAppUserID.Value)
                        investigationDetail.CompletedBy = investigationUser.UserName
                    End If

                    Dim detailViolations = buy.GetAssessedVendorViolations()

                    For Each assessedViolation In detailViolations
                        Dim detailViolationItem = New DetailViolation()

                        detailViolationItem.Actions = assessedViolation.AssessmentSummary
                        detailViolationItem.ActionDate = assessedViolation.Date.ToShortDateString()
                        detailViolationItem.Overturned = assessedViolation.OverrideReason
                        Dim violationRecord = Violation.GetViolation(assessedViolation.ViolationID)
                        detailViolationItem.Violation = violationRecord.ShortDescription

                        investigationDetail.DetailViolations.Add(detailViolationItem)
                    Next

                    investigationDetails.Add(investigationDetail)
                Next

                ' Flattens the details into plain text: action, "Completed:" and "Assessment:"
                ' lines, then a "Violation:" and "Penalties Assessed:" pair per violation, then a
                ' blank separator line. Missing dates or assessments print as an empty remainder
                ' after the label.
                Dim violationList = New StringBuilder()
                For Each investigationDetail In investigationDetails
                    violationList.Append(investigationDetail.Action).AppendLine()
                    violationList.Append("Completed: " & investigationDetail.CompletedDate).AppendLine()
                    violationList.Append("Assessment: " & investigationDetail.Assessment).AppendLine()

                    If investigationDetail.DetailViolations.Count > 0 Then
                        For Each violationItem In investigationDetail.DetailViolations
                            violationList.Append("Violation: " & violationItem.Violation).AppendLine()
                            violationList.Append("Penalties Assessed: " & violationItem.Actions).AppendLine()

                        Next
                    End If
                    violationList.AppendLine()
                Next

                ' Added only when the appeal has an investigation. An investigation with no audits
                ' or buys yields an empty string here rather than no tag.
                Dictionary.Add("<V_VLIST>", violationList.ToString())
            End If
        End If
    End Sub
End Class

''' <summary>
''' Its extended step adds nothing, so the dictionary holds only the common vendor tags.
''' </summary>
Public Class MassCommunicationDataDictionary
    Inherits CommonDataDictionary

    Public Sub New(VendorID As Integer)
        MyBase.New(VendorID)
    End Sub

    Protected Overrides Sub PopulateExtendedValues(Dictionary As Collections.Generic.IDictionary(Of String, String))

    End Sub

End Class

''' <summary>
''' Its extended step adds nothing, so only the common vendor tags are produced.
''' </summary>
Public Class AuthorizationDataDictionary
    Inherits CommonDataDictionary

    Protected m_VendorAuthorizationStepID As Integer?

    Public Sub New(VendorID As Integer, VendorAuthorizationStepID As Integer?)
        MyBase.New(VendorID)
    End Sub

    Protected Overrides Sub PopulateExtendedValues(Dictionary As Collections.Generic.IDictionary(Of String, String))

    End Sub
End Class

''' <summary>
''' Adds denial tags. With a step ID, the reason comes from that step's comment and the end date
''' from the vendor's current authorization. Without a step ID, both tags are set to empty strings.
''' </summary>
Public Class AuthorizationDenialDataDictionary
    Inherits CommonDataDictionary

    Protected m_VendorAuthorizationStepID As Integer?

    Public Sub New(VendorID As Integer, VendorAuthorizationStepID As Integer?)
        MyBase.New(VendorID)

        Me.m_VendorAuthorizationStepID = VendorAuthorizationStepID
    End Sub

    Protected Overrides Sub PopulateExtendedValues(Dictionary As Collections.Generic.IDictionary(Of String, String))
        If m_VendorAuthorizationStepID.HasValue Then
            Dim VendorAuthorizationStep As VendorAuthorizationStep = Model.VendorAuthorization.GetVendorAuthorizationStep(m_VendorAuthorizationStepID.Value)
            If Not VendorAuthorizationStep.Comment Is Nothing Then
                Dictionary("<V_DENY_REASON>") = VendorAuthorizationStep.Comment
            End If

            ' The current authorization is fetched again through the data service factory, not
            ' taken from the base class's vendor. It is used without a Nothing check.
            Dim VA As VendorAuthorization = DataServicesFactory.GetVendorDataservice.GetCurrentVendorAuthorization(m_VendorID)
            If VA.ExpirationDate.HasValue Then
                Dictionary.Add("<V_DENY_EDATE>", VA.ExpirationDate.Value.ToShortDateString)
            End If
        Else
            ' The indexer guarantees both denial tags exist, empty, when there is no step, so
            ' consumers always find them in that case.
            Dictionary("<V_DENY_REASON>") = String.Empty
            Dictionary("<V_DENY_EDATE>") = String.Empty
        End If
    End Sub
End Class

''' <summary>
''' Its extended step adds nothing, so only the common vendor tags are produced.
''' </summary>
Public Class ApplicationWithdrawnDataDictionary
    Inherits CommonDataDictionary

    Protected m_VendorAuthorizationStepID As Integer?

    Public Sub New(VendorID As Integer, VendorAuthorizationStepID As Integer?)
        MyBase.New(VendorID)
    End Sub

    Protected Overrides Sub PopulateExtendedValues(Dictionary As Collections.Generic.IDictionary(Of String, String))

    End Sub
End Class

Public Class FoodBasketRejectDataDictionary
    Inherits CommonDataDictionary

    Protected m_FoodBasketID As Integer?

    Public Sub New(VendorID As Integer, FoodBasketID As Integer?)
        MyBase.New(VendorID)

        m_FoodBasketID = FoodBasketID
    End Sub

    Protected Overrides Sub PopulateExtendedValues(Dictionary As Collections.Generic.IDictionary(Of String, String))
        ' The default instance is replaced when an ID is given. Without an ID, no analysis tag is
        ' written.
        Dim FoodBasketResult As FoodBasketAnalysis = New FoodBasketAnalysis
        If m_FoodBasketID.HasValue Then
            FoodBasketResult = FoodBasketAnalysis.GetFoodBasketAnalysis(m_FoodBasketID.Value)
            ' Outcome IDs 1, 2 and 3 each map to a fixed phrase. Any other ID matches no Case and
            ' leaves "<V_ANALYSIS_ASSESSMENT>" absent.
            Select Case FoodBasketResult.ctFoodBasketAnalysisOutcomeID
                Case 3
                    Dictionary.Add("<V_ANALYSIS_ASSESSMENT>", "Deny As Not Competitive")
                Case 1
                    Dictionary.Add("<V_ANALYSIS_ASSESSMENT>", "Accept As Competitive")
                Case 2
                    Dictionary.Add("<V_ANALYSIS_ASSESSMENT>", "Accept With Competitive")
            End Select

        End If

    End Sub
End Class
