''' <summary>Represents options to differentiate revenue/expense entries</summary>
Public Enum CreditDebitIndicator
    ''' <summary>
    ''' Values start at 1, so the default 0 is neither credit nor debit.
    ''' </summary>
    Credit = 1
    Debit = 2
End Enum
