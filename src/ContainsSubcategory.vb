''' <summary>
''' Whether an individual's medical documentation for a date already covers a food subcategory.
''' </summary>
Public Enum ContainsSubcategory
    [No] = 0
    [Yes] = 1
End Enum
