' A check template lookup entry that carries raster data and separate VOID raster data as byte
' arrays.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.Serialization

Namespace Lookup

	<Serializable()>
    Public Class CheckTemplate
        Inherits LookupBase

        <DataMember()>
        Public Property RasterData As Byte()

        <DataMember()>
        Public Property VOIDRasterData As Byte()
    End Class

End Namespace
