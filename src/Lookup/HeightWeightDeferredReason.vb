' A height and weight deferral reason lookup entry with nothing beyond LookupBase.
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.ComponentModel.DataAnnotations

Namespace Lookup

	<Serializable()>
    Public Class HeightWeightDeferredReason
        Inherits LookupBase

    End Class

End Namespace
