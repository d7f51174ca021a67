' Declares a data-contract lookup entry that adds a short name, which CopyFieldsFrom copies
' together with the base fields.
Imports System.Runtime.Serialization
Namespace Lookup
<DataContract()>
<Serializable()> _
Public Class UnitOfMeasure
    Inherits LookupBase

    Public Sub New()
    End Sub

#Region "Properties"

    <DataMember()> _
    Public Property ShortName As String


#End Region


#Region "Methods"

    Protected Overrides Sub CopyFieldsFrom(source As ModelBase)
        ' Only a UnitOfMeasure source copies anything. The base copy runs inside this type check,
        ' so any other LookupBase source leaves even Name untouched.
        Dim uom As UnitOfMeasure = TryCast(source, UnitOfMeasure)
        If uom IsNot Nothing Then
            ShortName = uom.ShortName
            MyBase.CopyFieldsFrom(uom)
        End If
    End Sub

#End Region

End Class

End Namespace
