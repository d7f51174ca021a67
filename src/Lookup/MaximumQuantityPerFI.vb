' Extends LookupBase with a Decimal MaximumQuantity and can persist itself through the common data
' service.
Imports Tormevo.Framework.Classes.DataClasses
Imports System.Runtime.Serialization

Namespace Lookup
    <Serializable()> Public Class MaximumQuantityPerFI
        Inherits LookupBase

        Private _MaximumQuantity As Decimal
        <DataMember()> Public Property MaximumQuantity() As Decimal
            Get
                Return _MaximumQuantity
            End Get
            Set(ByVal value As Decimal)
                _MaximumQuantity = value
            End Set
        End Property
        ''' <summary>
        ''' Passes the whole instance to the service and returns the service's integer result
        ''' unchanged; no value is checked before the call.
        ''' </summary>
        Public Function SaveOrUpdate() As Integer
            Dim ds As ICommonDataservice = DataServicesFactory.GetCommonDataservice
            Return ds.SaveOrUpdateMaximumQuantityPerFI(Me)
        End Function

    End Class
End Namespace
