Imports System.Collections.Generic

Namespace Lookup
''' <summary>
''' WIC category lookup that adds a CategoryCode.
''' </summary>
<Serializable()> _
Public Class WICCategory
    Inherits LookupBase

    Public Sub New()
    End Sub

    Public Property CategoryCode As String

    ''' <summary>
    ''' The risk codes of this category, each with its dates (see WICCategoryRiskCode).
    ''' </summary>
    Public Property WICCategoryRiskCodes As List(Of WICCategoryRiskCode) = New List(Of WICCategoryRiskCode)

    ''' <summary>
    ''' Queries the certification data service on every call; nothing is cached.
    ''' </summary>
    Public Shared Function GetInPriorityOrder() As List(Of WICCategory)
        Return DataServicesFactory.GetCertificationDataService.GetOrderedWICCategory()
    End Function


End Class
End Namespace
