''' <summary>
''' The stored part of a duplicate history entry; DuplicateHistoryItem adds the working values
''' that are not stored.
''' </summary>
Public Class DuplicateHistoryItemBase
    Inherits ModelBase
End Class
