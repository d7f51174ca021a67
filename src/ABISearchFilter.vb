Imports System.Runtime.Serialization

''' <summary>
''' The search filter of the automated benefit issuance (ABI) search in IFoodDataService; the
''' search returns its qualified rows in the same type.
''' </summary>
<DataContract()>
Public Class ABISearchFilter
End Class
