' Defines a lookup entry with a decimal low value and high value. Its shared loader fetches every
' entry through the family data service. It caches nothing, so each call copies the entries into a
' new list.
Imports System.Collections.Generic
Imports System.Linq
Imports System.Runtime.Serialization

Namespace Lookup
<DataContract()>
<Serializable()>
Public Class FormulaGivenAmount
    Inherits LookupBase

    Public Sub New()
    End Sub

    <DataMember()>
    Public Property LowValue As Decimal

    <DataMember()>
    Public Property HighValue As Decimal

    Public Shared Function GetAllFormulaGivenAmount() As IList(Of FormulaGivenAmount)
        Return DataServicesFactory.GetFamilyDataservice.GetAllFormulaGivenAmount().ToList
    End Function

End Class
End Namespace
