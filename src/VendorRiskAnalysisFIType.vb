' Holds one entry for vendor risk analysis: an ID, name, description and redeemed count, a
' Selected flag and a collection of detail rows. Every property is a plain wrapper over its field
' with no checks. None of the setters raise change notifications; only additions to and removals
' from Details do, through the observable collection.
Imports System.Collections.ObjectModel
Public Class VendorRiskAnalysisFIType

    Private m_Selected As Boolean
    Private m_ID As Integer
    Private m_Name As String
    Private m_Redeemed As Integer
    ''' <summary>
    ''' Starts as an empty ObservableCollection, so Details is not Nothing on a new item until a
    ''' caller assigns Nothing.
    ''' </summary>
    Private m_Details As New ObservableCollection(Of VendorRiskAnalysisFITypeDetail)
    Private m_Description As String


    Public Property Selected As Boolean
        Get
            Return Me.m_Selected
        End Get
        Set(value As Boolean)
            Me.m_Selected = value
        End Set
    End Property


    Public Property ID As Integer
        Get
            Return Me.m_ID
        End Get
        Set(value As Integer)
            Me.m_ID = value
        End Set
    End Property

    Public Property Name As String
        Get
            Return Me.m_Name
        End Get
        Set(value As String)
            Me.m_Name = value
        End Set
    End Property

    Public Property Redeemed As Integer
        Get
            Return Me.m_Redeemed
        End Get
        Set(value As Integer)
            Me.m_Redeemed = value
        End Set
    End Property

    ''' <summary>
    ''' The setter replaces the whole collection object; it does not copy items into the existing
    ''' one.
    ''' </summary>
    Public Property Details As ObservableCollection(Of VendorRiskAnalysisFITypeDetail)
        Get
            Return Me.m_Details
        End Get
        Set(value As ObservableCollection(Of VendorRiskAnalysisFITypeDetail))
            Me.m_Details = value
        End Set
    End Property

    Public Property Description As String
        Get
            Return Me.m_Description
        End Get
        Set(value As String)
            Me.m_Description = value
        End Set
    End Property

End Class
