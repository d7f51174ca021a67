''' <summary>
''' Placeholders that stand for an absent value in a batch file row. Number is -1, which no
''' amount or quantity in a redemption row takes, unlike 0.
''' </summary>
Public Enum TormevoBatchFileDefaultValueEnum
    Number = -1
End Enum
