''' <summary>
''' Holds one exception row that can point to a file, a subscriber and an EB row; each nullable ID
''' pairs with a reference property of the same type.
''' </summary>
Public Class BT271Excp
    Public Property BT271ExcpID() As Integer
    Public Property BT271FileID() As System.Nullable(Of Integer)
    Public Property BT271SubscriberID() As System.Nullable(Of Integer)
    Public Property BT271EBID() As System.Nullable(Of Integer)
    Public Property ValidRequest() As String
    Public Property RejectCode() As String
    Public Property ActionCode() As String
    Public Property Mod_DateTime() As Date

    ''' <summary>
    ''' These Overridable references sit beside the nullable IDs above, and any of them may be
    ''' Nothing when its ID is unset.
    ''' </summary>
    Public Overridable Property BT271EB() As BT271EB
    Public Overridable Property BT271File() As BT271File
    Public Overridable Property BT271Subscriber() As BT271Subscriber

End Class
