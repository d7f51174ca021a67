' Extends LookupBase with an IsClosed flag and a shared function that finds the ID of a closed
' status.
Namespace Lookup
    <Serializable()>
    Public Class WICTaskStatus
        Inherits LookupBase

        Private _IsClosed As Boolean
        <Runtime.Serialization.DataMemberAttribute()>
        Public Property IsClosed() As Boolean
            Get
                Return _IsClosed
            End Get
            Set(ByVal value As Boolean)
                _IsClosed = value
            End Set
        End Property

        Public Shared Function ClosedID() As Integer
            ' Takes the first configured status that is both active and closed, so list order
            ' decides when several qualify.
            Dim status As Lookup.WICTaskStatus = Configuration.Current.WICTaskStatuses.Where(Function(i) i.IsActive And i.IsClosed).FirstOrDefault()
            If status IsNot Nothing Then
                Return status.ID
            End If
            ' Fallback used only when no active, closed status is configured.
            Return 2
        End Function
    End Class
End Namespace
