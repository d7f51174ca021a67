' Holds alternating quantity rules for each subcategory of a food classification: a month-one
' quantity, a month-two quantity and a maximum. The shared functions load and save a
' classification's rule set through the food data service. ApplyAlternatingQuantityRules uses the
' loaded rules to cap prescription detail quantities, depending on whether the participation month
' is odd or even.
Imports System.Runtime.Serialization

<Serializable()>
<DataContract()>
Public Class FoodAlternatingQuantity
    Inherits ModelBase

#Region " Properties "


    Private m_FoodSubcategoryID As Integer
    <DataMember()>
    Public Property FoodSubcategoryID As Integer
        Get
            Return m_FoodSubcategoryID
        End Get
        Set(value As Integer)
            m_FoodSubcategoryID = value
        End Set
    End Property

    Private m_FoodClasificationID As Integer
    <DataMember()>
    Public Property FoodClassificationID As Integer
        Get
            Return m_FoodClasificationID
        End Get
        Set(value As Integer)
            m_FoodClasificationID = value
        End Set
    End Property


    Private m_Month1Quantity As Decimal
    <DataMember()>
    Public Property Month1Quantity As Decimal
        Get
            Return m_Month1Quantity
        End Get
        Set(value As Decimal)
            m_Month1Quantity = value
        End Set
    End Property

    Private m_Month2Quantity As Decimal
    <DataMember()>
    Public Property Month2Quantity As Decimal
        Get
            Return m_Month2Quantity
        End Get
        Set(value As Decimal)
            m_Month2Quantity = value
        End Set
    End Property

    Private m_MaximumQuantity As Decimal
    <DataMember()>
    Public Property MaximumQuantity As Decimal
        Get
            Return m_MaximumQuantity
        End Get
        Set(value As Decimal)
            m_MaximumQuantity = value
        End Set
    End Property


    Public Shared Function GetAlternatingQuantitiesByFoodClassificationID(ByVal FoodClassificationID As Integer) As List(Of FoodAlternatingQuantity)
        Return DataServicesFactory.GetFoodDataService.GetAlternatingQuantitiesByFoodClassificationID(FoodClassificationID)
    End Function


    Public Shared Sub SaveAlternatingQuantityDefinition(ByVal FoodClassificationID As Integer, AltQtys As List(Of FoodAlternatingQuantity))
        DataServicesFactory.GetFoodDataService.SaveAlternatingQuantityDefinition(FoodClassificationID, AltQtys)
    End Sub

    ''' <summary>
    ''' Rewrites Quantity on the detail objects of each prescription in place. The rules are
    ''' reloaded from the data service once for every list entry, and Item1 of each tuple is the
    ''' date used to pick the next LDTU date.
    ''' </summary>
    Public Shared Sub ApplyAlternatingQuantityRules(ByRef FoodPrescriptions As List(Of Tuple(Of Date, FoodPrescription)), LDTUs As List(Of Date))
        Dim AltQtys As List(Of FoodAlternatingQuantity)
        For Each FoodPrescriptionControlItem In FoodPrescriptions
            AltQtys = GetAlternatingQuantitiesByFoodClassificationID(FoodPrescriptionControlItem.Item2.FoodClassificationID)

            ' Takes the earliest LDTU date strictly after the entry's date; if none qualifies,
            ' FirstOrDefault gives the default Date, which is passed on unchanged.
            Dim _PreviousLDTU As Date = (From _D As Date In LDTUs
                        Where _D > FoodPrescriptionControlItem.Item1
                            Order By (_D)).FirstOrDefault

            ' This is an inner join on subcategory, so details with no matching rule keep their
            ' quantity.
            For Each _FPD_AltQty In (From _FPD In FoodPrescriptionControlItem.Item2.GetFoodPrescriptionDetails
                                Join _altQty In AltQtys On _FPD.FoodSubcategoryID Equals _altQty.FoodSubcategoryID
                                Select New With {
                                    ._FPD = _FPD,
                                    ._altQty = _altQty
                                }).ToList

                ' Despite its name this is the smaller of the two monthly quantities: with Month1
                ' 4 and Month2 6 it is 4.
                Dim TwoMonthAverage As Decimal = IIf(_FPD_AltQty._altQty.Month1Quantity < _FPD_AltQty._altQty.Month2Quantity, _FPD_AltQty._altQty.Month1Quantity, _FPD_AltQty._altQty.Month2Quantity)

                If _FPD_AltQty._FPD.Quantity > TwoMonthAverage Then
                    ' Odd participation months take Month1Quantity and even ones take
                    ' Month2Quantity. With rules 4 and 6, a quantity of 8 or 5 becomes 4 in an odd
                    ' month and 6 in an even month, while a quantity of 3 stays 3.
                    If ParticipationMonth.GetParticipationMonth(_PreviousLDTU).Month Mod 2 = 1 Then
                        _FPD_AltQty._FPD.Quantity = _FPD_AltQty._altQty.Month1Quantity
                    Else
                        _FPD_AltQty._FPD.Quantity = _FPD_AltQty._altQty.Month2Quantity
                    End If
                End If
            Next

        Next
    End Sub

#End Region

End Class
