Partial Public Class Vendor

    ''' <summary>
    ''' Vendor authorization status IDs. Authorized is 1, the status under which the printout asks
    ''' for six months of invoices; Pending is 3, a status whose application-received step must be
    ''' complete.
    ''' </summary>
    Public Enum VendorAuthorizationStatuses
        Authorized = 1
        Expired = 2
        Pending = 3
        Terminated = 4
        Denied = 5
    End Enum

End Class
