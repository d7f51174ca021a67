Partial Public Class VendorAuthorization

    ''' <summary>
    ''' System-defined vendor authorization step IDs. Step 1 is the received application.
    ''' </summary>
    Public Enum SystemVendorAuthorizationSteps
        FoodBasketAnalyses = 2
        Endorse = 3
        Deny = 4
    End Enum

End Class
