'''<summary>
''' This class holds the risk factor default with epic combinations of WIC category ID and RiskAgeCategoryID. 
''' </summary>

<Runtime.Serialization.DataContract()>
Public Class RiskFactorDefault
    Inherits ModelBase

#Region " Properties "
    ''' <summary>Identifies the risk factor.</summary>
    <Runtime.Serialization.DataMember()>
    Public Property RiskFactorID() As Integer

    ''' <summary>Identifies the WIC category.</summary>
    <Runtime.Serialization.DataMember()>
    Public Property WICCategoryID() As Integer

    ''' <summary>Identifies the risk age category.</summary>
    <Runtime.Serialization.DataMember()>
    Public Property RiskAgeCategoryID() As Integer

    ''' <summary>
    ''' Not a DataMember, so it is not serialized; after deserialization the object is rebuilt on
    ''' first read from RiskFactorID.
    ''' </summary>
    Public Property RiskFactor() As RiskFactor
        Get
            ' Lazily resolves the ID against RiskFactor.RiskFactors and caches the result; an ID
            ' of 0 compares equal to Nothing and yields Nothing, and Single throws unless exactly
            ' one entry matches.
            If m_RiskFactor Is Nothing AndAlso RiskFactorID <> Nothing Then m_RiskFactor = RiskFactor.RiskFactors.Where(Function(_Item) _Item.ID = RiskFactorID).Single()
            Return m_RiskFactor
        End Get

        Set(value As RiskFactor)

            ' Stores the ID and the cached object together so the two stay consistent; Nothing is
            ' rejected with ArgumentException.
            If value IsNot Nothing Then
                RiskFactorID = value.ID
                m_RiskFactor = value
            Else
                Throw New ArgumentException()
            End If

        End Set

    End Property
    ''' <summary>
    ''' Cache filled by the getter or setter.
    ''' </summary>
    Private m_RiskFactor As RiskFactor

    Public Property WICCategory() As Lookup.WICCategory
        Get
            ' Resolves the ID against Configuration.Current.WICCategories on first read, following
            ' the same pattern: ID 0 gives Nothing, and anything other than one match throws.
            If m_WICCategory Is Nothing AndAlso WICCategoryID <> Nothing Then m_WICCategory = Configuration.Current.WICCategories.Where(Function(_Item) _Item.ID = WICCategoryID).Single()
            Return m_WICCategory
        End Get

        Set(value As Lookup.WICCategory)

            If value IsNot Nothing Then
                WICCategoryID = value.ID
                m_WICCategory = value
            Else
                Throw New ArgumentException()
            End If

        End Set

    End Property
    Private m_WICCategory As Lookup.WICCategory

    Public Property RiskAgeCategory() As Lookup.RiskAgeCategory
        Get
            ' Resolves the ID against Configuration.Current.RiskAgeCategories on first read, again
            ' treating ID 0 as unset.
            If m_RiskAgeCategory Is Nothing AndAlso RiskAgeCategoryID <> Nothing Then m_RiskAgeCategory = Configuration.Current.RiskAgeCategories.Where(Function(_Item) _Item.ID = RiskAgeCategoryID).Single()
            Return m_RiskAgeCategory
        End Get

        Set(value As Lookup.RiskAgeCategory)

            If value IsNot Nothing Then
                RiskAgeCategoryID = value.ID
                m_RiskAgeCategory = value
            Else
                Throw New ArgumentException()
            End If

        End Set

    End Property
    Private m_RiskAgeCategory As Lookup.RiskAgeCategory

    Public Shared ReadOnly Property RiskFactorDefaults() As IList(Of RiskFactorDefault)
        Get
            ' The list is fetched from the certification data service only on the first access,
            ' then shared by every caller.
            If m_RiskFactorDefaults Is Nothing Then
                Dim ds As ICertificationDataService = DataServicesFactory.GetCertificationDataService()
                m_RiskFactorDefaults = ds.GetRiskFactorDefaults()
            End If
            Return m_RiskFactorDefaults
        End Get
    End Property
    ''' <summary>
    ''' Process-wide cache shared by all instances.
    ''' </summary>
    Private Shared m_RiskFactorDefaults As IList(Of RiskFactorDefault)

#End Region ' Properties

End Class
