' Join row pairing a vendor risk analysis FI settings record with a food instrument type.
Imports System.Runtime.Serialization

<DataContract>
Public Class VendorRiskAnalysisFISettingsToFoodInstrumentType
    Inherits ModelBase

    <DataMember>
    Public Overridable Property VendorRiskAnalysisFISettingsID As Integer
    <DataMember>
    Public Overridable Property FoodInstrumentTypeID As Integer
End Class
