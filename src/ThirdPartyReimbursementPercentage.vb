' Holds a decimal reimbursement percentage for one WIC category ID.
Imports System.Runtime.Serialization
Public Class ThirdPartyReimbursementPercentage
    <DataMember()> Property WICCategoryID As Integer
    <DataMember()> Property Percentage As Decimal
End Class
