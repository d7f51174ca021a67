Namespace Global.Tormevo.Framework
    ''' <summary>
    ''' An item the CacheFramework keeps by ID. The cache compares LastModifiedDate with the source's
    ''' newest date to decide when an item is stale, and raises it when the source is newer.
    ''' </summary>
    Public Interface ICacheableWithID
        Property ID As Integer
        Property LastModifiedDate As DateTime
    End Interface
End Namespace
