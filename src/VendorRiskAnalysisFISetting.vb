' Holds a dated set of risk-analysis food-instrument settings with two child collections whose
' in-memory links are kept up by change handlers. A VendorRiskAnalysis child has its navigation
' reference set to this setting when added and cleared when removed. A link row in
' VendorRiskAnalysisFISettingsToFoodInstrumentTypes only receives this setting's ID when added.
' Save inserts through the vendor data service and copies the returned ID back onto Me.
' GetFITypesForRiskAnaylsis asks the same service for the food instrument types of a given
' setting.
Imports System.ComponentModel.DataAnnotations
Imports System.Data.Entity.Core.Objects.DataClasses
Imports System.ComponentModel.DataAnnotations.Schema
Imports System.Runtime.Serialization

<DataContract()>
Public Class VendorRiskAnalysisFISetting
    Inherits ModelBase

#Region " Primitive Properties "
    <DataMember()> _
    Public Overridable Property EffectiveDate As Date
    <DataMember()> _
    Public Overridable Property EndDate As Date?
#End Region

#Region " Navigation Properties "
    <DataMember()> _
    Public Overridable Property VendorRiskAnalysis As ICollection(Of VendorRiskAnalysis)
        Get
            ' Both collection getters build a FixupCollection lazily with its handler attached.
            ' The first read therefore never returns Nothing, and later Add calls are linked back
            ' to this setting.
            If _VendorRiskAnalysis Is Nothing Then
                Dim newCollection = New FixupCollection(Of VendorRiskAnalysis)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupVendorRiskAnalysis
                _VendorRiskAnalysis = newCollection
            End If
            Return _VendorRiskAnalysis
        End Get
        Set(ByVal value As ICollection(Of VendorRiskAnalysis))
            ' The handler is detached from a replaced FixupCollection and attached to the new one.
            ' A value of another ICollection type is stored without a handler, so its changes are
            ' not linked. Items already present are not relinked when the collection is assigned.
            If Not ReferenceEquals(_VendorRiskAnalysis, value) Then
                Dim previousValue = TryCast(_VendorRiskAnalysis, FixupCollection(Of VendorRiskAnalysis))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupVendorRiskAnalysis
                End If
                _VendorRiskAnalysis = value
                Dim newValue = TryCast(value, FixupCollection(Of VendorRiskAnalysis))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupVendorRiskAnalysis
                End If
            End If
        End Set
    End Property
    Private _VendorRiskAnalysis As ICollection(Of VendorRiskAnalysis)

    <DataMember()> _
    Public Overridable Property VendorRiskAnalysisFISettingsToFoodInstrumentTypes As ICollection(Of VendorRiskAnalysisFISettingsToFoodInstrumentType)
        Get
            If _VendorRiskAnalysisFISettingsToFoodInstrumentTypes Is Nothing Then
                Dim newCollection = New FixupCollection(Of VendorRiskAnalysisFISettingsToFoodInstrumentType)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupVendorRiskAnalysisFISettingsToFoodInstrumentTypes
                _VendorRiskAnalysisFISettingsToFoodInstrumentTypes = newCollection
            End If
            Return _VendorRiskAnalysisFISettingsToFoodInstrumentTypes
        End Get
        Set(ByVal value As ICollection(Of VendorRiskAnalysisFISettingsToFoodInstrumentType))
            If Not ReferenceEquals(_VendorRiskAnalysisFISettingsToFoodInstrumentTypes, value) Then
                Dim previousValue = TryCast(_VendorRiskAnalysisFISettingsToFoodInstrumentTypes, FixupCollection(Of VendorRiskAnalysisFISettingsToFoodInstrumentType))
                If previousValue IsNot Nothing Then
                    RemoveHandler previousValue.CollectionChanged, AddressOf FixupVendorRiskAnalysisFISettingsToFoodInstrumentTypes
                End If
                _VendorRiskAnalysisFISettingsToFoodInstrumentTypes = value
                Dim newValue = TryCast(value, FixupCollection(Of VendorRiskAnalysisFISettingsToFoodInstrumentType))
                If newValue IsNot Nothing Then
                    AddHandler newValue.CollectionChanged, AddressOf FixupVendorRiskAnalysisFISettingsToFoodInstrumentTypes
                End If
            End If
        End Set
    End Property
    Private _VendorRiskAnalysisFISettingsToFoodInstrumentTypes As ICollection(Of VendorRiskAnalysisFISettingsToFoodInstrumentType)
#End Region

#Region "Fixup Methods"

    Private Sub FixupVendorRiskAnalysis(ByVal sender As Object, ByVal e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As VendorRiskAnalysis In e.NewItems
                item.VendorRiskAnalysisFISetting = Me
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As VendorRiskAnalysis In e.OldItems
                ' Clearing only a child that still points here keeps a child that has since moved
                ' to another setting attached to its new parent.
                If ReferenceEquals(item.VendorRiskAnalysisFISetting, Me) Then
                    item.VendorRiskAnalysisFISetting = Nothing
                End If
            Next
        End If
    End Sub
    Private Sub FixupVendorRiskAnalysisFISettingsToFoodInstrumentTypes(ByVal sender As Object, ByVal e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As VendorRiskAnalysisFISettingsToFoodInstrumentType In e.NewItems
                ' Each item copies the ID this setting holds at the moment it is added, and the
                ' value is not refreshed later. Rows added before Save keep the earlier ID; rows
                ' added after Save get the stored one.
                item.VendorRiskAnalysisFISettingsID = Me.ID
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As VendorRiskAnalysisFISettingsToFoodInstrumentType In e.OldItems
            Next
        End If
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' The whole settings object is passed to the service, not just its ID.
    ''' </summary>
    Public Shared Function GetFITypesForRiskAnaylsis(FISettings As VendorRiskAnalysisFISetting) As List(Of VendorRiskAnalysisFIType)
        Dim FIList As List(Of VendorRiskAnalysisFIType)
        FIList = DataServicesFactory.GetVendorDataservice.GetFITypesForRiskAnalysisSettings(FISettings)

        Return FIList

    End Function

    Public Sub Save()
        Dim NewSettings As New VendorRiskAnalysisFISetting
        ' Only ID is taken from the service's result; the other values it returns are not copied
        ' onto this instance.
        NewSettings = DataServicesFactory.GetVendorDataservice.InsertRiskAnalysisFISetting(Me)
        Me.ID = NewSettings.ID
    End Sub

#End Region

End Class
