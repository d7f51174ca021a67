' A child certification age category lookup entry that adds MinAge and MaxAge bounds and an
' Is1Year flag. The class does no check between the two bounds.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.ComponentModel.DataAnnotations
Imports System.Runtime.Serialization

Namespace Lookup

	<Serializable()>
    Public Class ChildCertificationAgeCategory
        Inherits LookupBase

        <DataMember()>
        Public Property MinAge As Integer
        <DataMember()>
        Public Property MaxAge As Integer
        <DataMember()>
        Public Property Is1Year As Boolean

    End Class

End Namespace
