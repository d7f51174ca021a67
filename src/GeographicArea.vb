''' <summary>
''' Describes a geographic area made of definition rows, with vendor and participant counts, and
''' offers shared lookups and saves through the vendor and common data services. The definitions
''' collection is created on first read. When it is a FixupCollection, each added item gets
''' GeographicAreaID set to this area's ID at the moment of the add, so items added before the area
''' has a saved ID keep the old value. Copy returns a new object that shares the same definitions
''' collection rather than a clone, so edits through either object affect both. DeleteGeographicArea
''' does nothing for ID 0, and DetermineGeographicArea passes 0 for an omitted county.
''' </summary>
Public Class GeographicArea
    Inherits ModelBase

    Public Overridable Property Name As String
    Public Overridable Property VendorCount As Integer?
    Public Overridable Property ParticipantCount As Integer?
    Public Overridable Property ParticipantsToVendors As Integer?
    Public Overridable Property Slots As Integer?

    Public Overridable Property GeographicAreaUnitID As Integer
    Public Overridable Property IsActive As Boolean

    Private m_GeographicAreaDefinitions As ICollection(Of GeographicAreaDefinition)
    Public Overridable Property GeographicAreaDefinitions() As ICollection(Of GeographicAreaDefinition)
        Get
            If m_GeographicAreaDefinitions Is Nothing Then
                Dim newCollection = New FixupCollection(Of GeographicAreaDefinition)()
                AddHandler newCollection.CollectionChanged, AddressOf FixupGeographicAreaDefinitions
                m_GeographicAreaDefinitions = newCollection
            End If
            Return m_GeographicAreaDefinitions
        End Get
        Set
            If Not Equals(m_GeographicAreaDefinitions, value) Then
                Dim oldCollection = TryCast(m_GeographicAreaDefinitions, FixupCollection(Of GeographicAreaDefinition))
                If oldCollection IsNot Nothing Then
                    RemoveHandler oldCollection.CollectionChanged, AddressOf FixupGeographicAreaDefinitions
                End If
                m_GeographicAreaDefinitions = value
                Dim newCollection = TryCast(value, FixupCollection(Of GeographicAreaDefinition))
                If newCollection IsNot Nothing Then
                    AddHandler newCollection.CollectionChanged, AddressOf FixupGeographicAreaDefinitions
                End If
            End If
        End Set
    End Property
    Private Sub FixupGeographicAreaDefinitions(sender As Object, e As System.Collections.Specialized.NotifyCollectionChangedEventArgs)
        If e.NewItems IsNot Nothing Then
            For Each item As GeographicAreaDefinition In e.NewItems
                item.GeographicAreaID = Me.ID
            Next
        End If

        If e.OldItems IsNot Nothing Then
            For Each item As GeographicAreaDefinition In e.OldItems
            Next
        End If
    End Sub

    Public Shared Sub UpdateGeographicAreaParticipantsToVendors()

        DataServicesFactory.GetVendorDataservice().UpdateGeographicAreaParticipantsToVendors()

    End Sub

    Public Shared Function InsertOrUpdateGeographicArea(GeographicArea As GeographicArea) As GeographicArea

        GeographicArea = DataServicesFactory.GetVendorDataservice().InsertOrUpdateGeographicArea(GeographicArea)


        Return GeographicArea

    End Function

    Public Sub DeleteGeographicArea(GeographicArea As GeographicArea)
        If GeographicArea.ID = 0 Then
            Exit Sub
        End If


        DataServicesFactory.GetVendorDataservice().DeleteGeographicArea(GeographicArea.ID)

    End Sub


    Public Shared Function Copy(GeographicArea As GeographicArea) As GeographicArea
        Dim ga As New GeographicArea

        ga.Name = GeographicArea.Name
        ga.ID = GeographicArea.ID
        ga.VendorCount = GeographicArea.VendorCount
        ga.ParticipantCount = GeographicArea.ParticipantCount
        ga.ParticipantsToVendors = GeographicArea.ParticipantsToVendors
        ga.GeographicAreaUnitID = GeographicArea.GeographicAreaUnitID
        ga.IsActive = GeographicArea.IsActive
        ga.Slots = GeographicArea.Slots
        ga.GeographicAreaDefinitions = GeographicArea.GeographicAreaDefinitions

        Return ga

    End Function
    Public Function Save() As GeographicArea

        Return DataServicesFactory.GetVendorDataservice().InsertOrUpdateGeographicArea(Me)

    End Function

    Public Shared Function GetAllZipcodes() As IList(Of ZipCode)

        Return DataServicesFactory.GetCommonDataservice().GetAllZipcodes()

    End Function

    Public Shared Function GetAllGeographicArea() As IList(Of GeographicArea)

        Return DataServicesFactory.GetVendorDataservice().GetAllGeographicArea()

    End Function

    Public Shared Function GetZipcodeByCounty(CountyID As Integer) As IList(Of ZipCode)

        Return DataServicesFactory.GetCommonDataservice().GetZipcodesByCounty(CountyID)

    End Function

    Public Shared Function DetermineGeographicArea(Optional CountyID As Integer = Nothing, Optional ZipCode As String = Nothing) As GeographicArea

        Return DataServicesFactory.GetVendorDataservice().DetermineGeographicArea(CountyID, ZipCode)

    End Function

    Public Shared Function GetNumberOfVendorsInGeographicArea(GeographicAreaID As Integer) As Integer

        Return DataServicesFactory.GetVendorDataservice().GetNumberOfVendorsInGeographicArea(GeographicAreaID)

    End Function

End Class
