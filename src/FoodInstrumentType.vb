' Describes a food instrument type by its string code and the list of detail lines it contains,
' for serialization.
Imports System.Collections.Generic
Imports System.Runtime.Serialization

<DataContract()>
Public Class FoodInstrumentType
    Inherits ModelBase

    Public Sub New()
    End Sub

    <DataMember()>
    Public Property StringTypeCode As String

    <DataMember()>
    Public Property FoodInstrumentTypeDetails As List(Of FoodInstrumentTypeDetail)

End Class
