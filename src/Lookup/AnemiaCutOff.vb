' Holds one anemia cut-off row: standard and high-risk hemoglobin and hematocrit thresholds, plus
' cigarette and gestation-week bounds, keyed by a WIC category ID and a risk age category ID. Each
' ID property is what gets serialized. The matching object property looks the ID up in
' Configuration.Current the first time it is read and caches the result. Assigning the object also
' writes the ID. The shared AnemiaCutOffs property returns the whole list from Cache, and
' ShallowCopy gives a separate instance to edit.
Imports System.Runtime.Serialization

Namespace Lookup
    <DataContract()>
    Public Class AnemiaCutOff
        Inherits LookupBase

#Region "Properties"
        <DataMember()>
        Public Property WICCategoryID As Integer
            Get
                Return Me._WICCategoryID
            End Get
            Set(value As Integer)
                _WICCategoryID = value
            End Set
        End Property
        Private _WICCategoryID As Integer

        ''' <summary>
        ''' The wic category assigned to the lookDetail
        ''' </summary>
        Public Property WICCategory As WICCategory
            Get
                ' The lookup runs only when nothing is cached and the ID is nonzero, so ID 0
                ' returns Nothing. Single throws when no category, or more than one, has the ID.
                ' Example: with WICCategoryID = 3 and one category of ID 3, that object is cached,
                ' and later reads return it without searching.
                If m_WICCategory Is Nothing _
                    AndAlso Me.WICCategoryID <> 0 Then
                    m_WICCategory = Configuration.Current.WICCategories.Where(Function(_Item) _Item.ID = Me.WICCategoryID).Single
                End If
                Return m_WICCategory
            End Get
            Set(ByVal value As WICCategory)
                ' Nothing is rejected with ArgumentException, so this setter cannot clear the
                ' category.
                If value IsNot Nothing Then
                    ' The ID is written along with the cache so that the serialized ID matches the
                    ' assigned object.
                    Me.WICCategoryID = value.ID
                    m_WICCategory = value
                Else
                    Throw New ArgumentException
                End If
            End Set
        End Property
        ''' <summary>
        ''' This field has no DataMember, so it is not part of the contract; after deserialization
        ''' it starts empty and is filled from the ID on the first read.
        ''' </summary>
        Private m_WICCategory As WICCategory

        <DataMember()>
        Public Property RiskAgeCategoryID As Integer
            Get
                Return Me._RiskAgeCategoryID
            End Get
            Set(value As Integer)
                _RiskAgeCategoryID = value
            End Set
        End Property
        Private _RiskAgeCategoryID As Integer

        Public Property RiskAgeCategory As RiskAgeCategory
            Get
                ' Works like WICCategory, but searches Configuration.Current.RiskAgeCategories. ID
                ' 0 gives Nothing, and a missing or duplicate ID makes Single throw.
                If m_RiskAgeCategory Is Nothing _
                           AndAlso Me.RiskAgeCategoryID <> 0 Then
                    m_RiskAgeCategory = Configuration.Current.RiskAgeCategories.Where(Function(_Item) _Item.ID = Me.RiskAgeCategoryID).Single
                End If
                Return m_RiskAgeCategory
            End Get
            Set(ByVal value As RiskAgeCategory)
                ' Nothing throws ArgumentException; otherwise the ID and the cached object are set
                ' together.
                If value IsNot Nothing Then
                    Me.RiskAgeCategoryID = value.ID
                    m_RiskAgeCategory = value
                Else
                    Throw New ArgumentException
                End If
            End Set
        End Property
        Private m_RiskAgeCategory As RiskAgeCategory

        ''' <summary>
        ''' Decimal holds the configured threshold exactly, with no binary rounding.
        ''' </summary>
        <DataMember()>
        Public Property HemoglobinThreshold As Decimal
            Get
                Return Me._HemoglobinThreshold
            End Get
            Set(value As Decimal)
                _HemoglobinThreshold = value
            End Set
        End Property
        Private _HemoglobinThreshold As Decimal

        <DataMember()>
        Public Property HematocritThreshold As Decimal
            Get
                Return Me._HematocritThreshold
            End Get
            Set(value As Decimal)
                _HematocritThreshold = value
            End Set
        End Property
        Private _HematocritThreshold As Decimal

        ''' <summary>
        ''' The high-risk pair is stored apart from the standard pair above; nothing here enforces
        ''' any order between them.
        ''' </summary>
        <DataMember()>
        Public Property HighRiskHemoglobinThreshold As Decimal
            Get
                Return Me._HighRiskHemoglobinThreshold
            End Get
            Set(value As Decimal)
                _HighRiskHemoglobinThreshold = value
            End Set
        End Property
        Private _HighRiskHemoglobinThreshold As Decimal

        <DataMember()>
        Public Property HighRiskHematocritThreshold As Decimal
            Get
                Return Me._HighRiskHematocritThreshold
            End Get
            Set(value As Decimal)
                _HighRiskHematocritThreshold = value
            End Set
        End Property
        Private _HighRiskHematocritThreshold As Decimal

        ''' <summary>
        ''' Nothing here checks that the low value is no greater than the high value, or says
        ''' whether the bounds are inclusive.
        ''' </summary>
        <DataMember()>
        Public Property CigaretteLowValue As Integer
            Get
                Return Me._CigaretteLowValue
            End Get
            Set(value As Integer)
                _CigaretteLowValue = value
            End Set
        End Property
        Private _CigaretteLowValue As Integer

        <DataMember()>
        Public Property CigaretteHighValue As Integer
            Get
                Return Me._CigaretteHighValue
            End Get
            Set(value As Integer)
                _CigaretteHighValue = value
            End Set
        End Property
        Private _CigaretteHighValue As Integer

        ''' <summary>
        ''' Gestation bounds are unchecked integers, like the cigarette bounds.
        ''' </summary>
        <DataMember()>
        Public Property WeeksInGestationLowValue As Integer
            Get
                Return Me._WeeksInGestationLowValue
            End Get
            Set(value As Integer)
                _WeeksInGestationLowValue = value
            End Set
        End Property
        Private _WeeksInGestationLowValue As Integer

        <DataMember()>
        Public Property WeeksInGestationHighValue As Integer
            Get
                Return Me._WeeksInGestationHighValue
            End Get
            Set(value As Integer)
                _WeeksInGestationHighValue = value
            End Set
        End Property
        Private _WeeksInGestationHighValue As Integer

#End Region

#Region "Methods"
        ''' <summary>
        ''' Each read calls Cache.RetrieveList with the argument 0 and returns the list it gives.
        ''' </summary>
        Public Shared ReadOnly Property AnemiaCutOffs As IList(Of AnemiaCutOff)
            Get
                Return Cache.RetrieveList(Of AnemiaCutOff)(0)
            End Get
        End Property

        ''' <summary>
        ''' Creates a copy of the child. Used to edit individual items in a readlist or listbox.
        ''' </summary>
        Public Function ShallowCopy() As AnemiaCutOff
            ' MemberwiseClone copies every field. Edits to the copy's IDs and thresholds leave the
            ' original unchanged, but both instances hold the same cached category objects.
            Return MemberwiseClone()
        End Function
#End Region

    End Class
End Namespace
