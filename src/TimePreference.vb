''' <summary>
''' A lookup entry carrying a TimeSlot value; it has no serialization attributes.
''' </summary>
Public Class TimePreference
    Inherits Lookup.LookupBase


    Public Property TimeValue As TimeSlot

End Class
