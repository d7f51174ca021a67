Namespace Lookup
    Partial Public Class EbtMessageType

        ''' <summary>
        ''' EBT batch message types; GetStringValue writes each as its four digits.
        ''' </summary>
        Public Enum MessageTypeCode
            WICVendor = 9100
            WICCorporation = 9200
            WICVendorOperationalActivation = 9300
            CategorySubcategory = 9400
            UpcPluNte = 9500
            DailyBenefitActivity = 9600
            RedemptionTransaction = 9700
            RequestACHPayment = 9800
        End Enum

    End Class
End Namespace
