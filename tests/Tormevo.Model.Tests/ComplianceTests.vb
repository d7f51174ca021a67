''' <summary>Authorization steps and compliance events kept through the data services (IDs 76xx).</summary>
Public Class ComplianceTests

    <Fact>
    Public Sub CompletingAnAuthorizationStepSavesItsCommentAndReportsSuccess()
        ' The step already holds CompletedByAppUserID 5, and the update writes the comment while
        ' leaving that user ID unchanged.
        Dim s As New VendorAuthorizationStep With {.VendorAuthorizationID = 7601, .SystemDefinedVendorAuthorizationStepID = VendorAuthorization.SystemVendorAuthorizationSteps.Endorse, .CompletedByAppUserID = 5}
        Global.DataServices.InMemoryDataService.Keep(s)
        Dim result = VendorAuthorization.UpdateVendorAuthorizationStep(7601, VendorAuthorization.SystemVendorAuthorizationSteps.Endorse, "endorsed")
        ' The result is a Tuple of a success flag and a fixed message.
        Assert.Equal(Tuple.Create(True, "The vendor authorization step saved successfully."), result)
        Assert.Equal("endorsed", s.Comment)
        Assert.Equal(5, s.CompletedByAppUserID)
    End Sub

    <Fact>
    Public Sub AStepWithoutAVendorAuthorizationOrStepIsRefusedWithAMessage()
        ' CType selects each overload. A Nothing vendor, an ID of 0 and an authorization lacking
        ' the step each return False with their own message instead of throwing.
        Assert.Equal(Tuple.Create(False, "The vendor for the vendor authorization step cannot be null."),
                     VendorAuthorization.UpdateVendorAuthorizationStep(CType(Nothing, Vendor), VendorAuthorization.SystemVendorAuthorizationSteps.Deny))
        Assert.Equal(Tuple.Create(False, "The vendor authorization id for the vendor authorization step cannot be null or zero."),
                     VendorAuthorization.UpdateVendorAuthorizationStep(CType(0, Integer?), VendorAuthorization.SystemVendorAuthorizationSteps.Deny))
        ' authorization 7602 has no Deny step
        Assert.Equal(Tuple.Create(False, "The id for the vendor authorization cannot be null or zero."),
                     VendorAuthorization.UpdateVendorAuthorizationStep(CType(7602, Integer?), VendorAuthorization.SystemVendorAuthorizationSteps.Deny))
    End Sub

    <Fact>
    Public Sub AComplianceBuyIsTheTriggeringEventOfItsViolationsDatedWhenOpenedUntilCompleted()
        Dim buy As New ComplianceBuy With {.ID = 7603, .VendorID = 7603, .OpenedDate = #4/1/2091#}
        Global.DataServices.InMemoryDataService.Keep(buy)
        ' The event holds only a type and an ID, and the buy is read from the store by that ID, so
        ' the buy is kept first.
        Dim te As New TriggeringEvent With {.TriggeringEventTypeId = TriggeringEvent.TriggeringEventType.ComplianceBuy, .TriggeringEventId = buy.ID}
        Assert.Equal("Compliance Buy", te.TriggeringEventTypeName)
        Assert.Equal(7603, DirectCast(te.TriggeringEventObject, ComplianceBuy).VendorID)
        ' The date is the opened date until CompletedDate is set, then the completed date; it is
        ' read live, not cached.
        Assert.Equal(CType(#4/1/2091#, Date?), te.TriggeringEventDate)
        buy.CompletedDate = #4/3/2091#
        Assert.Equal(CType(#4/3/2091#, Date?), te.TriggeringEventDate)
    End Sub

    <Fact>
    Public Sub AnUnknownTriggeringEventTypeIsNamedNAOrRefused()
        Assert.Equal("N/A", New TriggeringEvent().TriggeringEventTypeName)
        ' Type 9 is not a known type, and it throws a base Exception, which is the exact type
        ' Assert.Throws(Of Exception) needs.
        Dim ex = Assert.Throws(Of Exception)(Function() New TriggeringEvent With {.TriggeringEventTypeId = 9, .TriggeringEventId = 1}.TriggeringEventObject)
        Assert.Equal("Unknown TriggeringEventType on TriggeringEvent object.", ex.Message)
    End Sub

    <Fact>
    Public Sub ASavedMonitoringVisitTakesItsIDAndIsFoundAgain()
        Dim visit As New MonitoringVisit With {.VendorID = 7604, .DateOfVisit = #5/1/2091#}
        ' The visit passes itself as the object to save; the save gives it a positive ID, and the
        ' date is read back through the vendor data service.
        visit.SaveAndCloseTask(visit, Nothing)
        Assert.True(visit.ID > 0)
        Assert.Equal(CType(#5/1/2091#, Date?), DataServicesFactory.GetVendorDataservice().GetMonitoringVisit(visit.ID).DateOfVisit)
    End Sub

    <Fact>
    Public Sub AMonitoringVisitViolationRecordsTheViolationItself()
        Dim vv As New VendorViolation With {.ID = 7612, .Violation = New Violation With {.ID = 7611}}
        ' ViolationID comes from the nested Violation and VendorViolationID from the vendor
        ' violation; the last two arguments are not checked here.
        Dim row As New MonitoringVisitViolation(vv, 7613, 7614)
        Assert.Equal(7611, row.ViolationID)
        Assert.Equal(CType(7612, Integer?), row.VendorViolationID)
    End Sub

    <Fact>
    Public Sub AClosedInventoryAuditIsSavedAndItsViolationsPointBackAtIt()
        Dim audit As New InventoryAudit With {.VendorID = 7605, .OpenedDate = #6/1/2091#}
        ' Close saves the audit, so it has an ID before SaveViolations points each violation's
        ' triggering event at it.
        audit.Close()
        Assert.True(audit.ID > 0)
        Dim violations As New List(Of VendorViolation) From {New VendorViolation With {.VendorID = 7605}}
        audit.SaveViolations(violations)
        Assert.Equal(TriggeringEvent.TriggeringEventType.InventoryAudit, violations(0).TriggeringEvent.TriggeringEventTypeId)
        Assert.Equal(audit.ID, violations(0).TriggeringEvent.TriggeringEventId)
        ' SaveViolations also saves each violation, giving it a positive ID.
        Assert.True(violations(0).ID > 0)
    End Sub

End Class
