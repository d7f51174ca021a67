''' <summary>
''' Contract for types that fill a string-keyed dictionary with their values.
''' </summary>
Public Interface ICommunicationDataDictionary

    Sub PopulateValues(ByVal Dictionary As IDictionary(Of String, String))

End Interface
