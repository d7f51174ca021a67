''' <summary>
''' Carries a single integer template ID in an overridable property, so a derived class can override
''' it.
''' </summary>
Public Class AppointmentAssetTemplateApplied
    Public Overridable Property AssetTemplateID As Integer
End Class
