' Describes a navigation page and its links to WIC categories, both serialized as data contracts;
' a page carries its view, view model, link text, icon and placement flags. Related lookups
' (module, location type, WIC category) are resolved lazily by ID from Configuration.Current and
' cached in private fields. The shared GetNavPages asks the security data service for the pages
' the logged-in user may reach in the current location context. ReadOnlyPageIDList turns a fixed
' set of view names into page IDs. NavPageToctWICCategory is the join row between a page and a WIC
' category.
Imports System.Linq
Imports Tormevo.Web.Common.DataServices
Imports System.Runtime.Serialization
Imports System.ServiceModel
Imports Tormevo.Model.Lookup
Imports Tormevo.Web.Model
Imports Tormevo.Framework.Data.Dispatcher

<DataContract(), System.Serializable()> _
Public Class NavPage
	Inherits ModelBase


	Public Sub New()
        ' Pages default to being usable while disconnected. This member is emitted even when
        ' False, so a client always receives the explicit value.
        AllowDisconnected = True
	End Sub

    <DataMember()> _
    Public Overridable Property NavModuleID As System.Nullable(Of Integer)

    Private m_NavModule As NavModule

    Public ReadOnly Property NavModule As NavModule
        Get
            If NavModuleID IsNot Nothing Then
                ' The module is loaded once for a positive ID and then reused, and the cache is
                ' cleared only when NavModuleID becomes Nothing. Single throws unless exactly one
                ' configured module has the ID.
                If (m_NavModule Is Nothing) AndAlso NavModuleID > 0 Then
                    m_NavModule = Configuration.Current.NavModules.Where(Function(_C) _C.ID = NavModuleID).Single
                End If
            Else
                m_NavModule = Nothing
            End If
            Return m_NavModule
        End Get
    End Property

    Private m_LocationType As LocationType
    Public ReadOnly Property LocationType As LocationType
        Get
            ' A LocationTypeID of 0, the default, leaves the result Nothing; otherwise Single
            ' resolves the matching type and caches it.
            If (m_LocationType Is Nothing) AndAlso (LocationTypeID > 0) Then m_LocationType = Configuration.Current.LocationTypes.Where(Function(_C) _C.ID = LocationTypeID).Single
            Return m_LocationType
        End Get
    End Property

	<DataMember()> _
    Public Overridable Property View As String

	<DataMember()> _
    Public Overridable Property ViewModel As String

	<DataMember()> _
    Public Overridable Property LinkText As String

    <DataMember(EmitDefaultValue:=False)> _
    Public Overridable Property LinkTextWithAccessKey As String
        Get
            ' Falls back to LinkText on the first read and keeps that value, so later changes to
            ' LinkText no longer flow through.
            If m_LinkTextWithAccessKey Is Nothing Then m_LinkTextWithAccessKey = LinkText
            Return m_LinkTextWithAccessKey
        End Get
        Set(value As String)
            m_LinkTextWithAccessKey = value
        End Set
    End Property
    Private m_LinkTextWithAccessKey As String

    <DataMember(EmitDefaultValue:=False)> _
    Public Overridable Property Icon As String

    <DataMember(EmitDefaultValue:=False)> _
    Public Overridable Property ParentID As System.Nullable(Of Integer)

    <DataMember(EmitDefaultValue:=False)> _
    Public Overridable Property IsInNavPanel As Boolean

    <DataMember(EmitDefaultValue:=False)> _
    Public Overridable Property IsInMenu As Boolean

    <DataMember(EmitDefaultValue:=False)> _
    Public Overridable Property DisplayOrder As Integer

	<DataMember(EmitDefaultValue:=False)> _
    Public Overridable Property IsCertificationRequired As Boolean

	<DataMember(EmitDefaultValue:=False)> _
    Public Overridable Property StoreViewModel As Boolean

	<DataMember(EmitDefaultValue:=False)> _
    Public Overridable Property NavitageOnDataContextChange As Boolean

	<DataMember(EmitDefaultValue:=False)> _
    Public Overridable Property LocationTypeID As Integer

    <DataMember(EmitDefaultValue:=True)>
    Public Overridable Property AllowDisconnected As Boolean

    Private m_NavPageWICCategories As IList(Of NavPageToctWICCategory)

	<DataMember(EmitDefaultValue:=False)> _
	Public Overridable Property NavPageWICCategories As IList(Of NavPageToctWICCategory)
		Get
			' The getter never returns Nothing, because an empty list is created on demand.
			If m_NavPageWICCategories Is Nothing Then m_NavPageWICCategories = New List(Of NavPageToctWICCategory)
			Return m_NavPageWICCategories
		End Get
		Set(value As IList(Of NavPageToctWICCategory))
			' Stores a new List built from the assigned sequence rather than the caller's
			' instance.
			m_NavPageWICCategories = value.ToList
		End Set
	End Property

    Private m_WICCategories As IList(Of Lookup.WICCategory)

    Public ReadOnly Property WICCategories As IList(Of Lookup.WICCategory)
        Get
            ' Built once from the join rows, skipping rows whose category does not resolve, such
            ' as WICCategoryID 0; rows added later are not reflected.
            If m_WICCategories Is Nothing Then m_WICCategories = (From _NW In NavPageWICCategories Where _NW.WICCategory IsNot Nothing Select _NW.WICCategory).ToList
            Return m_WICCategories
        End Get
    End Property

    'Get list of Page IDs that are readonly and should not warn the user that data will be lost when navigating to them'
    Public Shared Function ReadOnlyPageIDList() As List(Of Integer)
        Dim ViewNames As New List(Of String)
        ViewNames.Add("FamilyAlerts")
        ViewNames.Add("CarePlanView")
        ViewNames.Add("CarePlanDetailedView")
        ViewNames.Add("VoidFI")
        ViewNames.Add("FamilySubsequentCertification")
        ViewNames.Add("ParticipantComments")
        ViewNames.Add("EBTActivityHistory")
        ViewNames.Add("IndividualScannedDocuments")

        Return DataServicesFactory.GetSecurityDataservice.GetNavPageIDsByViews(ViewNames)
    End Function

    Public Shared Function GetNavPages() As IList(Of NavPage)
        ' Without a logged-in user, an empty list is returned. Otherwise only the ID of the
        ' location matching LocationContext is passed, and the other two are 0. For example, a
        ' clinic context sends (user ID, 0, 0, clinic ID).
        If AppUser.LoggedInUser IsNot Nothing Then
            Return DataServicesFactory.GetSecurityDataservice.GetNavPages(AppUser.LoggedInUser.ID, If(AppUser.LocationContext = LocationContext.StateAgency, AppUser.SelectedStateAgency.ID, 0), If(AppUser.LocationContext = LocationContext.LocalAgency, AppUser.SelectedLocalAgency.ID, 0), If(AppUser.LocationContext = LocationContext.Clinic, AppUser.SelectedClinicLocation.ID, 0)).ToList
        Else
            Return New List(Of NavPage)
        End If
    End Function

    Public Overrides Function ToString() As String
        Return String.Concat(MyBase.ToString, " ", If(LinkText, String.Empty))
    End Function
End Class

<DataContract(), System.Serializable()>
Public Class NavPageToctWICCategory
    Inherits ModelBase

    Public Sub New()

    End Sub

    <DataMember>
    Public Overridable Property NavPageID As Integer

    <DataMember>
    Public Overridable Property WICCategoryID As Integer

    Private m_WICCategory As Lookup.WICCategory
    Public Property WICCategory As Lookup.WICCategory
        Get
            ' Resolved from the lookup configuration once WICCategoryID is nonzero; the setter
            ' copies the category's ID back into WICCategoryID.
            If (WICCategoryID <> 0) AndAlso (m_WICCategory Is Nothing) Then m_WICCategory = Configuration.Current.WICCategories.Where(Function(_W) _W.ID = WICCategoryID).Single
            Return m_WICCategory
        End Get
        Set(value As Lookup.WICCategory)
            m_WICCategory = value
            WICCategoryID = m_WICCategory.ID
        End Set
    End Property

End Class
