''' <summary>
''' Serializable result holding an integer return value and error value.
''' </summary>
<Runtime.Serialization.DataContract>
Public Class MedicaidEligibilityResponse
    <Runtime.Serialization.DataMember()>
    Public Property ReturnValue As Integer

    <Runtime.Serialization.DataMember()>
    Public Property ErrorValue As Integer

End Class
