' Partial class that adds three in-memory properties to DuplicateHistoryItem; none of them are
' saved to the database.
Partial Public Class DuplicateHistoryItem
    Inherits DuplicateHistoryItemBase

#Region " Temporary Properties not stored in database "

	Public Property ConflictingPerson As PersonBase

	Public Property ContactID1 As Integer

	Public Property ContactID2 As Integer

#End Region
End Class
