' Links a scanned document to a price survey by ID; under the data contract only PriceSurveyID is
' marked for serialization, so the PriceSurvey object and Dummy are not.
Imports System.Runtime.Serialization

<DataContract>
Public Class PriceSurveyToScannedDocument
    Inherits ScannedDocument
    <DataMember>
    Public Property PriceSurveyID As Integer

#Region "Optional Properties"
    'Other Entity-Specific Properties go here
    Public Property PriceSurvey As PriceSurvey
        Get
            Return m_PriceSurvey
        End Get
        Set(value As PriceSurvey)
            m_PriceSurvey = value
        End Set
    End Property
    Private m_PriceSurvey As PriceSurvey

#End Region
    Public Property Dummy As Boolean

End Class
