' Adds a vendor event history query to the service contract; the event type filter and both date
' bounds are nullable, so callers can pass Nothing.
Imports System.ServiceModel
Partial Public Interface IVendorDataService

    <OperationContract()>
    Function GetVendorEventHistory(ByVal VendorID As Integer, _
                                   ByVal Filter As VendorEventType?, _
                                   ByVal FromDate As Date?, _
                                   ByVal ToDate As Date?) As List(Of VendorEvent)

End Interface
