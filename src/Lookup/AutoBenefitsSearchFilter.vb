' An auto-benefits search filter lookup entry that adds a short and a long description to
' LookupBase.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.Serialization

Namespace Lookup
	<Serializable()>
    Public Class AutoBenefitsSearchFilter
        Inherits LookupBase

#Region "Properties"
        <DataMember()>
        Public Property Description As String
        <DataMember()>
        Public Property LongDescription As String
#End Region

        ''' <summary>
        ''' Converting to text gives Name rather than either description.
        ''' </summary>
        Public Overrides Function ToString() As String
            Return Name
        End Function

    End Class

End Namespace
