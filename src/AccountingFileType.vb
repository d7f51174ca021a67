''' <summary>
''' The kind of record a state accounting transaction is sent as.
''' </summary>
Public Enum AccountingFileType
    Expense = 1
    Revenue = 2
End Enum
