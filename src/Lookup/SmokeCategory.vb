Namespace Lookup
    ''' <summary>
    ''' A tobacco use category of an individual. IsUser marks the categories of people who smoke.
    ''' </summary>
    <Serializable()> Public Class SmokeCategory
        Inherits LookupBase

        <System.Runtime.Serialization.DataMember()>
        Public Property IsUser As Boolean

    End Class
End Namespace
