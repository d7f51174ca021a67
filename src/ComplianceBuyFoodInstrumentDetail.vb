''' <summary>
''' Joins a compliance buy detail line to a food instrument detail line, carrying the received
''' quantity, item cost, an optional maximum and a unit conversion. Setting either reference
''' property also copies that object's ID into the matching ID property. That way the IDs stay
''' usable after serialization, even where the referenced object itself is not part of the contract.
''' </summary>
<System.Runtime.Serialization.DataContract()>
Public Class ComplianceBuyFoodInstrumentDetail
    Inherits ModelBase

    Private m_ComplianceBuyDetail As ComplianceBuyDetail
    Private m_FoodInstrumentDetail As FoodInstrumentDetail

#Region "Constructor"
    Public Sub New()
        MyBase.New()
    End Sub
#End Region

#Region "Properties"

    <System.Runtime.Serialization.DataMember()>
    Public Property ComplianceBuyDetailID As Integer

    <System.Runtime.Serialization.DataMember()>
    Public Property ReceiptQuantity As Decimal

    <System.Runtime.Serialization.DataMember()>
    Public Property ItemCost As Decimal

    <System.Runtime.Serialization.DataMember()>
    Public Property FoodInstrumentDetailID As Integer

    ''' <summary>
    ''' Not a data member, so only ComplianceBuyDetailID travels with the contract. Assigning
    ''' Nothing drops the reference but leaves ComplianceBuyDetailID at its last value.
    ''' </summary>
    Public Property ComplianceBuyDetail As ComplianceBuyDetail
        Get
            Return m_ComplianceBuyDetail
        End Get
        Set(value As ComplianceBuyDetail)
            m_ComplianceBuyDetail = value
            If m_ComplianceBuyDetail IsNot Nothing Then
                ComplianceBuyDetailID = value.ID
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property FoodInstrumentDetail As FoodInstrumentDetail
        Get
            Return m_FoodInstrumentDetail
        End Get
        Set(value As FoodInstrumentDetail)
            m_FoodInstrumentDetail = value
            If m_FoodInstrumentDetail IsNot Nothing Then
                FoodInstrumentDetailID = m_FoodInstrumentDetail.ID
            End If
        End Set
    End Property

    <System.Runtime.Serialization.DataMember()>
    Public Property MaximumQuantity As Decimal?

    <System.Runtime.Serialization.DataMember()>
    Public Property UnitOfMeasure As String

    <System.Runtime.Serialization.DataMember()>
    Public Property ConversionFactor As Decimal?

#End Region

    ''' <summary>
    ''' Runs the base reset first, then drops both references. By the setters above,
    ''' ComplianceBuyDetailID and FoodInstrumentDetailID keep their values.
    ''' </summary>
    Public Overrides Sub ClearModelFields(Optional ByVal TreatAsNew As Boolean = True)
        MyBase.ClearModelFields(TreatAsNew)
        Me.ComplianceBuyDetail = Nothing
        Me.FoodInstrumentDetail = Nothing

    End Sub

End Class
