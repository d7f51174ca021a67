''' <summary>
''' Picks a peer group for one vendor and saves it as the vendor's current assignment, unless the
''' vendor already has one. AutoAssignPeerGroup drives the work: LoadCriteria fetches the vendor,
''' its current operation and any existing assignment, and only when no assignment exists does it
''' also load the address, geographic area, candidate peer groups and active criteria settings.
''' GetBestPeerGroup then builds a priority-ordered list of the vendor's criteria values and has the
''' candidates ranked, taking the first one. All steps share state through the private properties,
''' so LoadCriteria must run before the others.
''' </summary>
Public Class PeerGroupAssignmentEvaluator
    Private Property VendorID As Integer
    Private Property Vendor As Vendor
    Private Property VendorOperation As VendorOperation
    Private Property PhysicalAddress As Address
    Private Property GeographicArea As GeographicArea
    Private Property PeerGroupAssignment As PeerGroupAssignment
    ''' <summary>
    ''' Holds the candidate groups from LoadCriteria until EvaluatePeerGroups replaces them with the
    ''' ranked list that GetBestPeerGroup reads from index 0.
    ''' </summary>
    Private Property PeerGroups As List(Of PeerGroup)
    Private Property PeerGroupCriteriaSetting As PeerGroupCriteriaSetting
    ''' <summary>
    ''' Filled by LoadVendorStats, and GetBestPeerGroup treats a non-empty list as the sign that
    ''' ranking has already run.
    ''' </summary>
    Private Property VendorStats As List(Of PeerGroupControlItem)

    ''' <summary>
    ''' Only records the ID, and no data is fetched until AutoAssignPeerGroup calls LoadCriteria.
    ''' </summary>
    Public Sub New(VendorID As Integer)
        Me.VendorID = VendorID
    End Sub

    ''' <summary>
    ''' Every lookup is guarded by a Nothing check, so calling this more than once on the same
    ''' instance does not fetch the same value again, except the candidate peer groups and criteria
    ''' settings, which are reloaded each time no assignment exists.
    ''' </summary>
    Private Sub LoadCriteria()

        'Get Vendor
        If Me.Vendor Is Nothing Then
            Me.Vendor = DataServicesFactory.GetVendorDataservice.GetVendor(VendorID)
        End If

        'Get Current Vendor Operation
        If Me.VendorOperation Is Nothing Then
            Me.VendorOperation = DataServicesFactory.GetVendorDataservice.GetCurrentVendorOperation(VendorID)
        End If

        'Check to see if the vendor currently has assigned Peer Group
        If Me.PeerGroupAssignment Is Nothing Then
            Me.PeerGroupAssignment = DataServicesFactory.GetVendorDataservice.GetCurrentPeerGroupAssignment(VendorID)
        End If

        ' When an assignment already exists, the address, area, peer groups and criteria stay
        ' Nothing, so nothing after this may read them on that path; AutoAssignPeerGroup returns
        ' True before it does.
        If Me.PeerGroupAssignment Is Nothing Then

            'Get Current Physical Address
            If PhysicalAddress Is Nothing Then
                PhysicalAddress = DataServicesFactory.GetVendorDataservice.GetCurrentVendorPhysicalAddress(VendorID)
            End If

            'Get Geographic Area
            If Me.GeographicArea Is Nothing AndAlso PhysicalAddress IsNot Nothing Then
                ' This runs only when an address was found, so with no address GeographicArea
                ' stays Nothing and LoadVendorStats leaves out the geographic criterion.
                Me.GeographicArea = GeographicArea.DetermineGeographicArea(PhysicalAddress.CountyID, PhysicalAddress.ZipCode)
            End If

            'Load Model Peer Groups
            PeerGroups = PeerGroup.GetPeerGroupsExcludingMAR
            Me.PeerGroupCriteriaSetting = DataServicesFactory.GetVendorDataservice.GetActivePeerGroupCriteriaSettings

        End If

    End Sub

    Private Function GetBestPeerGroup() As PeerGroup

        'Load the vendor stats and evaluate the peer groups if not done yet.
        If VendorStats Is Nothing OrElse VendorStats.Count = 0 Then
            LoadVendorStats()
            EvaluatePeerGroups()
        End If

        'The best PeerGroup will be first in the ordered list.
        If PeerGroups IsNot Nothing AndAlso PeerGroups.Count > 0 Then
            Dim BestPeerGroup As PeerGroup = PeerGroups(0)
            Return BestPeerGroup
        End If

        Return Nothing

    End Function

    ''' <summary>
    ''' Builds one row for each active criterion in the criteria settings, with its label and the
    ''' vendor's value. Some criteria, such as population center and WIC sales, get a label only and
    ''' no value. It needs PeerGroupCriteriaSetting, Vendor and VendorOperation from LoadCriteria.
    ''' </summary>
    Private Sub LoadVendorStats()

        VendorStats = New List(Of PeerGroupControlItem)
        ' This local copy of the reference lets the blocks below read the operation without the Me
        ' prefix.
        Dim VendorOperation As VendorOperation = Me.VendorOperation

        'Add store type
        Dim VendorStat As PeerGroupControlItem
        If Me.PeerGroupCriteriaSetting.StoreTypeActive Then
            VendorStat = New PeerGroupControlItem()
            VendorStat.CriteriaPriority = Me.PeerGroupCriteriaSetting.StoreTypePriority
            ' The priority is put in front of the label, so a priority of 2 gives "(2) Store
            ' Type".
            VendorStat.CriteriaName = "(" & VendorStat.CriteriaPriority & ") Store Type"
            VendorStat.CriteriaValue = Me.Vendor.VendorStoreType.Name
            VendorStats.Add(VendorStat)
        End If

        'Add Geogaphic Area
        If Me.PeerGroupCriteriaSetting.GeographicAreaActive Then

            'Only if Geographic Area was determined
            If Me.GeographicArea IsNot Nothing Then
                VendorStat = New PeerGroupControlItem()
                VendorStat.CriteriaPriority = Me.PeerGroupCriteriaSetting.GeographicAreaPriority
                VendorStat.CriteriaName = "(" & VendorStat.CriteriaPriority & ") Geographic Area"
                VendorStat.CriteriaValue = Me.GeographicArea.Name
                VendorStats.Add(VendorStat)
            End If

        End If

        'Add Sales
        If Me.PeerGroupCriteriaSetting.SalesVolumeActive Then
            VendorStat = New PeerGroupControlItem()
            VendorStat.CriteriaPriority = Me.PeerGroupCriteriaSetting.SalesVolumePriority
            VendorStat.CriteriaName = "(" & VendorStat.CriteriaPriority & ") Sales Volume"
            ' A missing sales figure is shown as "unknown" and the row is still added, so the
            ' criterion always appears once it is active.
            If IsNothing(VendorOperation.ActualTotalSales) Then
                VendorStat.CriteriaValue = "unknown"
            Else
                ' Formats with no decimal places in the current culture, so 12345.6 becomes
                ' "$12,346" under a US culture.
                VendorStat.CriteriaValue = FormatCurrency(VendorOperation.ActualTotalSales, 0)
            End If
            VendorStats.Add(VendorStat)
        End If

        'Add SNAP Sales
        If Me.PeerGroupCriteriaSetting.SNAPSalesActive Then
            VendorStat = New PeerGroupControlItem()
            VendorStat.CriteriaPriority = Me.PeerGroupCriteriaSetting.SNAPSalesPriority
            VendorStat.CriteriaName = "(" & VendorStat.CriteriaPriority & ") SNAP Sales"
            If IsNothing(VendorOperation.ActualSNAPSales) Then
                VendorStat.CriteriaValue = "unknown"
            Else
                VendorStat.CriteriaValue = FormatCurrency(VendorOperation.ActualSNAPSales, 0)
            End If
            VendorStats.Add(VendorStat)
        End If

        'Add Population Center
        If Me.PeerGroupCriteriaSetting.PopulationCenterActive Then
            VendorStat = New PeerGroupControlItem()
            VendorStat.CriteriaPriority = Me.PeerGroupCriteriaSetting.PopulationCenterPriority
            VendorStat.CriteriaName = "(" & VendorStat.CriteriaPriority & ") Population Center"
            VendorStats.Add(VendorStat)
        End If

        'Add WIC
        If Me.PeerGroupCriteriaSetting.WICSalesActive Then
            VendorStat = New PeerGroupControlItem()
            VendorStat.CriteriaPriority = Me.PeerGroupCriteriaSetting.WICSalesPriority
            VendorStat.CriteriaName = "(" & VendorStat.CriteriaPriority & ") WIC Sales"
            VendorStats.Add(VendorStat)
        End If


        'Add unique participants 
        If Me.PeerGroupCriteriaSetting.UniqueParticipantsServedActive Then
            VendorStat = New PeerGroupControlItem()
            VendorStat.CriteriaPriority = Me.PeerGroupCriteriaSetting.UniqueParticipantsServedPriority
            VendorStat.CriteriaName = "(" & VendorStat.CriteriaPriority & ") Participants Served"
            VendorStats.Add(VendorStat)
        End If

        'Add number of registers 
        If Me.PeerGroupCriteriaSetting.NumberOfRegistersActive Then
            VendorStat = New PeerGroupControlItem()
            VendorStat.CriteriaPriority = Me.PeerGroupCriteriaSetting.NumberOfRegistersPriority
            VendorStat.CriteriaName = "(" & VendorStat.CriteriaPriority & ") Number Of Registers"
            If IsNothing(VendorOperation.NumberOfRegisters) Then
                VendorStat.CriteriaValue = "unknown"
            Else
                ' Formats with group separators and no decimals, so 1234 becomes "1,234" under a
                ' US culture.
                VendorStat.CriteriaValue = FormatNumber(VendorOperation.NumberOfRegisters, 0)
            End If
            VendorStats.Add(VendorStat)
        End If

        'Add number of parttime 
        If Me.PeerGroupCriteriaSetting.NumberOfParttimeEmployeesActive Then
            VendorStat = New PeerGroupControlItem()
            VendorStat.CriteriaPriority = Me.PeerGroupCriteriaSetting.NumberOfParttimeEmployeesPriority
            VendorStat.CriteriaName = "(" & VendorStat.CriteriaPriority & ") Part-time Employees"
            VendorStats.Add(VendorStat)
        End If

        'Add number of fulltime
        If Me.PeerGroupCriteriaSetting.NumberOfFulltimeEmployeesActive Then
            VendorStat = New PeerGroupControlItem()
            VendorStat.CriteriaPriority = Me.PeerGroupCriteriaSetting.NumberOfFulltimeEmployeesPriority
            VendorStat.CriteriaName = "(" & VendorStat.CriteriaPriority & ") Fulltime Employees"
            VendorStats.Add(VendorStat)
        End If

        'Add square footage
        If Me.PeerGroupCriteriaSetting.SquareFootageActive Then
            VendorStat = New PeerGroupControlItem()
            VendorStat.CriteriaPriority = Me.PeerGroupCriteriaSetting.SquareFootagePriority
            VendorStat.CriteriaName = "(" & VendorStat.CriteriaPriority & ") Square Footage"
            If IsNothing(VendorOperation.SquareFootage) Then
                VendorStat.CriteriaValue = "unknown"
            Else
                VendorStat.CriteriaValue = FormatNumber(VendorOperation.SquareFootage, 0)
            End If
            VendorStats.Add(VendorStat)
        End If

        'Add Scanners
        If Me.PeerGroupCriteriaSetting.HasScannersActive Then
            VendorStat = New PeerGroupControlItem()
            VendorStat.CriteriaPriority = Me.PeerGroupCriteriaSetting.HasScannerPriority
            VendorStat.CriteriaName = "(" & VendorStat.CriteriaPriority & ") Has Scanners"
            ' Stores the flag's text form as the value.
            VendorStat.CriteriaValue = VendorOperation.HasScanningCapability.ToString
            VendorStats.Add(VendorStat)
        End If

        'Add WIC Scanners
        If Me.PeerGroupCriteriaSetting.HasWICScannersActive Then
            VendorStat = New PeerGroupControlItem()
            VendorStat.CriteriaPriority = Me.PeerGroupCriteriaSetting.HasWICScannersPriority
            VendorStat.CriteriaName = "(" & VendorStat.CriteriaPriority & ") WIC Enabled Scanners"
            VendorStat.CriteriaValue = VendorOperation.HasWICScanningCapability.ToString
            VendorStats.Add(VendorStat)
        End If

        'Add Above 50%
        If Me.PeerGroupCriteriaSetting.Above50PercentActive Then
            VendorStat = New PeerGroupControlItem()
            VendorStat.CriteriaPriority = Me.PeerGroupCriteriaSetting.Above50PercentPriority
            VendorStat.CriteriaName = "(" & VendorStat.CriteriaPriority & ") 50% WIC Sales"
            VendorStats.Add(VendorStat)
        End If

        'Add Previous Authorization
        If Me.PeerGroupCriteriaSetting.PreviouslyAuthorizedActive Then
            VendorStat = New PeerGroupControlItem()
            VendorStat.CriteriaPriority = Me.PeerGroupCriteriaSetting.PreviouslyAuthorizedPriority
            VendorStat.CriteriaName = "(" & VendorStat.CriteriaPriority & ") Recently Authorized"

            'Check previous Authorization status
            If Me.Vendor.CurrentVendorAuthorization.VendorAuthorizationStatusID = Vendor.VendorAuthorizationStatuses.Authorized Then

                ' DateDiff by month counts calendar month boundaries crossed and ignores the day,
                ' so January 31 to February 1 counts as one month. The first entry of the
                ' authorization history supplies the start date.
                Dim Months As Integer = DateDiff(DateInterval.Month, Me.Vendor.VendorAuthorizationHistory(0).EffectiveDate.Value, TormevoDate.Today.Date)
                ' More than six months gives "No", so a start date four months back gives "Yes",
                ' and exactly six also gives "Yes".
                If Months > 6 Then
                    VendorStat.CriteriaValue = "No"
                Else
                    VendorStat.CriteriaValue = "Yes"
                End If

            Else
                VendorStat.CriteriaValue = "No"
            End If
            VendorStats.Add(VendorStat)
        End If

        ' Sorts ascending by priority, so priorities 3, 1, 2 end up in the order 1, 2, 3. OrderBy
        ' is stable, so rows with equal priority keep the order they were added in.
        VendorStats = VendorStats.OrderBy(Function(PeerGroupControlItem) PeerGroupControlItem.CriteriaPriority).ToList

    End Sub

    Private Sub EvaluatePeerGroups()

        'Evaluate PeerGroups using all of the stats passed
        PeerGroups = Vendor.EvaluatePeerGroups(VendorID, PeerGroups)

    End Sub

    ''' <summary>
    ''' Returns True when an assignment already existed or a new one was saved. It returns False
    ''' when the vendor has no current operation or no peer group could be chosen.
    ''' </summary>
    Public Function AutoAssignPeerGroup() As Boolean

        'First load all the data needed
        LoadCriteria()

        If PeerGroupAssignment Is Nothing Then
            ' The new assignment is tied to the operation's ID, so without a current operation
            ' nothing can be saved.
            If VendorOperation Is Nothing Then Return False
            'Get the best peer group
            Dim BestPeerGroup As PeerGroup = GetBestPeerGroup()

            If BestPeerGroup IsNot Nothing AndAlso VendorOperation IsNot Nothing Then
                'we were able to assign a peer group
                Dim PeerGroupAssignment = New PeerGroupAssignment()
                ' Both dates come from TormevoDateTime.Now, so the assignment takes effect when it
                ' is made.
                PeerGroupAssignment.AssignedDate = TormevoDateTime.Now
                PeerGroupAssignment.EffectiveDate = TormevoDateTime.Now
                PeerGroupAssignment.VendorOperationID = VendorOperation.ID
                PeerGroupAssignment.PeerGroupID = BestPeerGroup.ID
                PeerGroupAssignment.Save()
                Return True
            Else
                Return False
            End If
        Else
            'PeerGroupAssignment already exists.
            Return True
        End If

    End Function

End Class
