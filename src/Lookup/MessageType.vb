' Names the batch-file message types as four-digit string codes that step by 100, from "9000" for
' card changes to "9800" for payment requests. The class is NotInheritable and holds only
' constants, so it serves purely as a lookup table.
Namespace Lookup
Public NotInheritable Class MessageType
    Public Const CardChangeBatchFile As String = "9000"
    Public Const WICVendorBatchFile As String = "9100"
    Public Const WICCorporationBatchFile As String = "9200"
    Public Const WICVendorOperationalActivationBatchFile As String = "9300"
    Public Const CategorySubcategoryBatchFile As String = "9400"
    Public Const UPCPLUandNTEBatchFile As String = "9500"
    Public Const DailyBenefitActivityBatchFile As String = "9600"
    Public Const RedemptionBatchFile As String = "9700"
    Public Const RequestACHPaymentBatchFile As String = "9800"
End Class
End Namespace
