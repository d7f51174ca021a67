' Defines a lookup entry that links to a risk code and a WIC category by ID. On first read, each
' object is resolved from a shared list (RiskCode.RiskCodes or
' Configuration.Current.WICCategories) and then cached. Setting an object stores its ID as well;
' setting Nothing throws ArgumentException.
Namespace Lookup
<Serializable()> _
Public Class InappropriateNutritionPractice
    Inherits LookupBase

    Private m_RiskCode As RiskCode
    Private m_WICCategory As WICCategory

    Public Sub New()
    End Sub

    Public Property RiskCodeID As Integer
    Public Property RiskCode As RiskCode
        Get
            ' ID 0 returns Nothing without a search. Single throws unless exactly one entry
            ' matches. Once cached, the object is not refreshed when RiskCodeID alone is changed.
            If m_RiskCode Is Nothing AndAlso RiskCodeID <> 0 Then
                m_RiskCode = (From _Item In RiskCode.RiskCodes
                                    Where _Item.ID = RiskCodeID
                                    Select _Item).Single

            End If
            Return m_RiskCode
        End Get
        Set(value As RiskCode)
            If value IsNot Nothing Then
                RiskCodeID = value.ID
                m_RiskCode = value
            Else
                Throw New ArgumentException
            End If
        End Set
    End Property

    Public Property WICCategoryID As Integer
    Public Property WICCategory As WICCategory
        Get
            If m_WICCategory Is Nothing AndAlso WICCategoryID <> 0 Then
                m_WICCategory = (From _Item In Configuration.Current.WICCategories
                                    Where _Item.ID = WICCategoryID
                                    Select _Item).Single
            End If
            Return m_WICCategory
        End Get
        Set(value As WICCategory)
            If value IsNot Nothing Then
                WICCategoryID = value.ID
                m_WICCategory = value
            Else
                Throw New ArgumentException
            End If
        End Set
    End Property

End Class
End Namespace
