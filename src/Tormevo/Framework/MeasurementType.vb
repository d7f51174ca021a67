Namespace Global.Tormevo.Framework
    ''' <summary>
    ''' The unit system a Weight or Length is entered in. Metric and Standard (US) are converted
    ''' by the Weight and Length constructors; the other members leave the value at 0.
    ''' </summary>
    Public Enum MeasurementType
        NotEntered = 0
        Metric = 1
        Standard = 2
        English = 3
        Actual = 4
        Pounds = 5
    End Enum
End Namespace
