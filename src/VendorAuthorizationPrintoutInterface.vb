''' <summary>
''' Holds a vendor's past, present and future authorizations for the authorization printout. Each of
''' the three slots repeats the same set: a nullable authorization id, contract start and end dates,
''' a status id, and selected and visible flags, so a slot can exist with no authorization in it.
''' SelectedAuthorizationPrintout, SelectionCount and SelectedVendorAuthorizationID record the
''' choice made across the slots.
''' </summary>
Public Interface VendorAuthorizationPrintoutInterface
    Property VendorID As Integer?
    Property SelectedAuthorizationPrintout As SelectedVendorAuthorizationPrintoutEnum
    Property PastVendorAuthorizationID As Integer?
    Property PastContractStartDate As DateTime?
    Property PastContractEndDate As DateTime?
    Property PastVendorAuthorizationStatusID As Integer?
    Property PastAuthorizationSelected As Boolean
    Property PastAuthorizationVisible As Boolean
    Property PresentVendorAuthorizationID As Integer?
    Property PresentContractStartDate As DateTime?
    Property PresentContractEndDate As DateTime?
    Property PresentVendorAuthorizationStatusID As Integer?
    Property PresentAuthorizationSelected As Boolean
    Property PresentAuthorizationVisible As Boolean
    Property FutureVendorAuthorizationID As Integer?
    Property FutureContractStartDate As DateTime?
    Property FutureContractEndDate As DateTime?
    Property FutureVendorAuthorizationStatusID As Integer?
    Property FutureAuthorizationSelected As Boolean
    Property FutureAuthorizationVisible As Boolean
    Property SelectionCount As Integer
    Property SelectedVendorAuthorizationID As Integer?
End Interface
