' Describes one line of a redemption transaction: the food subcategory, amount and quantity
' requested, set against the paid amount and quantity, together with a benefit subcategory and a
' UPC. The related subcategory and UPC model are loaded from their IDs on first read. The UPC
' texts come from the loaded model and are cached. Setting an ID clears the caches that depend on
' it, and assigning a non-null related object copies its ID back.
Imports System.Runtime.Serialization

Partial Public Class FarmersMarketEBTRedemptionTransactionDetail
    Inherits ModelBase

#Region "Model Properties"
<DataMember()>
Public Property FarmersMarketEBTRedemptionTransactionID As Integer
<DataMember()>
Public Property RequestedFoodSubcategoryID As Integer
<DataMember()>
Public Property RequestedPurchaseAmount As Decimal
<DataMember()>
Public Property RequestedQuantity As Decimal
<DataMember()>
Public Property ExchangeSize As Decimal
<DataMember()>
Public Property BenefitUnitDescription As String
<DataMember()>
Public Property PaidAmount As Decimal
<DataMember()>
Public Property PaidQuantity As Decimal

Private m_UpcID As Integer
''' <summary>
''' Changing the ID clears the cached UPC model and texts, so the next reads load them for the new
''' ID.
''' </summary>
<DataMember()>
Public Property UPCID As Integer
Get
Return m_UpcID
End Get
Set(value As Integer)
m_UpcID = value
m_UPCModel = Nothing
m_UPC = Nothing
m_UPCCode = Nothing
m_UPCDescription = Nothing
End Set
End Property

Private m_BenefitFoodSubcategoryID As Integer
<DataMember()>
Public Property BenefitFoodSubcategoryID As Integer
Get
Return m_BenefitFoodSubcategoryID
End Get
Set(value As Integer)
m_BenefitFoodSubcategoryID = value
' Clearing the cached subcategory makes the next read load the one for the new ID.
m_BenefitFoodSubcategory = Nothing
End Set
End Property


#End Region

#Region "Lazy-loaded relationship properties"

Private m_BenefitFoodSubcategory As FoodSubcategory
Public Property BenefitFoodSubcategory As FoodSubcategory
Get
' The subcategory is loaded only for positive IDs. If the lookup returns Nothing, nothing is
' cached and the next read tries again.
If m_BenefitFoodSubcategory Is Nothing _
   And (BenefitFoodSubcategoryID > 0) Then
	m_BenefitFoodSubcategory = FoodSubcategory.GetFoodSubcategory(BenefitFoodSubcategoryID)
End If
Return m_BenefitFoodSubcategory
End Get
Set(value As FoodSubcategory)
m_BenefitFoodSubcategory = value
' Assigning Nothing resets the ID to 0, which also stops the getter from trying to reload.
m_BenefitFoodSubcategoryID = If(value IsNot Nothing, value.ID, 0)
End Set
End Property
#End Region

Private m_UPCModel As UPC
<DataMember()>
Public Property UPCModel As UPC
Get
' Unlike the other lazy properties, this one loads without checking that UPCID is positive, and it
' passes Nothing as the second argument.
If m_UPCModel Is Nothing Then
	m_UPCModel = Tormevo.Model.UPC.GetUpc(Me.UPCID, Nothing)
End If
Return m_UPCModel
End Get
Set(value As UPC)
' The text caches are cleared so UPC, UPCCode and UPCDescription reload from the new model.
' Assigning Nothing leaves the stored ID unchanged.
m_UPCModel = value
m_UPC = Nothing
m_UPCCode = Nothing
m_UPCDescription = Nothing

If m_UPCModel IsNot Nothing Then
	m_UpcID = m_UPCModel.ID
End If
End Set
End Property

    Private m_UPC As String
    Public ReadOnly Property UPC As String
        Get
            ' The first read for a positive UPCID may trigger the UPC model load. When no model is
            ' found, an empty string is cached, and IsNullOrEmpty treats that as unset, so the
            ' lookup repeats on later reads.
            If String.IsNullOrEmpty(m_UPC) _
               And (UPCID > 0) Then
                ' Takes the model's Description, the same source that UPCDescription uses.
                m_UPC = If(UPCModel IsNot Nothing, UPCModel.Description, String.Empty)
            End If
            Return m_UPC
        End Get
    End Property

    Private m_UPCCode As String
    Public ReadOnly Property UPCCode As String
        Get
            If String.IsNullOrEmpty(m_UPCCode) _
               And (UPCID > 0) Then
                ' The only text property that reads the model's Code.
                m_UPCCode = If(UPCModel IsNot Nothing, UPCModel.Code, String.Empty)
            End If
            Return m_UPCCode
        End Get
    End Property

    Private m_UPCDescription As String
    Public ReadOnly Property UPCDescription As String
        Get
            If String.IsNullOrEmpty(m_UPCDescription) _
               And (UPCID > 0) Then
                m_UPCDescription = If(UPCModel IsNot Nothing, UPCModel.Description, String.Empty)
            End If
            Return m_UPCDescription
        End Get
    End Property

End Class
