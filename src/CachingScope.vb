''' <summary>
''' The list key passed to Cache.RetrieveList. Database is 0, the key under which a list holds
''' every stored record rather than those of one parent.
''' </summary>
Public Enum CachingScope
    Database = 0
End Enum
