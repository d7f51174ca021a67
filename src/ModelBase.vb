Imports System.Runtime.Serialization
Imports Tormevo.Framework

''' <summary>
''' Base of the model entities: the record ID and the audit fields (who created and last changed
''' the record, and when). The cache keeps entities by ID and compares LastModifiedDate with the
''' source to decide when a cached copy is stale.
''' </summary>
<Serializable()>
<DataContract()>
Public MustInherit Class ModelBase
    Implements ICacheableWithID

    ''' <summary>
    ''' Name of the replication row GUID column that tables carry besides their own columns.
    ''' </summary>
    Public Const RowGuidString As String = "rowguid"

    ''' <summary>
    ''' List keys for Cache.RetrieveList and Cache.RetrieveFromList.
    ''' </summary>
    Public NotInheritable Class CacheConstants
        ''' <summary>
        ''' The FoodSubcategory list is keyed by food category ID, and a key of 0 or less holds
        ''' the subcategories of every category, so any subcategory ID can be looked up in it.
        ''' </summary>
        Public Const CategoryIDCodeLookup As Integer = 0
    End Class

#Region " Properties "

    Protected _ID As Integer
    Private m_CreatedDate As DateTime
    Private m_CreatedByAppUserID As Integer
    Private m_LastModifiedDate As DateTime
    Private m_LastModifiedByAppUserID As Integer

    <DataMember()>
    Public Overridable Property ID() As Integer Implements ICacheableWithID.ID
        Get
            Return _ID
        End Get
        Set(ByVal value As Integer)
            _ID = value
        End Set
    End Property

    <DataMember()>
    Public Overridable Property CreatedDate() As DateTime
        Get
            Return m_CreatedDate
        End Get
        Set(ByVal value As DateTime)
            m_CreatedDate = value
        End Set
    End Property

    <DataMember()>
    Public Overridable Property CreatedByAppUserID() As Integer
        Get
            Return m_CreatedByAppUserID
        End Get
        Set(ByVal value As Integer)
            m_CreatedByAppUserID = value
        End Set
    End Property

    <DataMember()>
    Public Overridable Property LastModifiedDate() As DateTime Implements ICacheableWithID.LastModifiedDate
        Get
            Return m_LastModifiedDate
        End Get
        Set(ByVal value As DateTime)
            m_LastModifiedDate = value
        End Set
    End Property

    <DataMember()>
    Public Overridable Property LastModifiedByAppUserID() As Integer
        Get
            Return m_LastModifiedByAppUserID
        End Get
        Set(ByVal value As Integer)
            m_LastModifiedByAppUserID = value
        End Set
    End Property

    ''' <summary>
    ''' The users behind CreatedByAppUserID and LastModifiedByAppUserID, when loaded. Setting one
    ''' does not change the ID; callers that need both in step copy the ID themselves.
    ''' </summary>
    Public Property CreatedByAppUser As AppUser
    Public Property LastModifiedByAppUser As AppUser
    Public Property CreatedByUser As AppUser
    Public Property LastModifiedByUser As AppUser

    ''' <summary>
    ''' The user name of a loaded CreatedByAppUser, else an empty string. Subclasses may fetch the
    ''' user by CreatedByAppUserID.
    ''' </summary>
    Public Overridable ReadOnly Property CreatedBy As String
        Get
            If CreatedByAppUser IsNot Nothing Then
                Return CreatedByAppUser.UserName
            End If
            Return String.Empty
        End Get
    End Property

#End Region

#Region " Methods "

    ''' <summary>
    ''' Drops the loaded audit users. With TreatAsNew the ID and the audit fields are reset as
    ''' well, so the object saves as a new record. Subclasses clear their own references and call
    ''' this.
    ''' </summary>
    Public Overridable Sub ClearModelFields(Optional ByVal TreatAsNew As Boolean = True)
        If TreatAsNew Then
            ID = 0
            CreatedDate = Nothing
            CreatedByAppUserID = 0
            LastModifiedDate = Nothing
            LastModifiedByAppUserID = 0
        End If
        CreatedByAppUser = Nothing
        LastModifiedByAppUser = Nothing
        CreatedByUser = Nothing
        LastModifiedByUser = Nothing
    End Sub

    ''' <summary>
    ''' Copies the audit fields of source into this object; the ID stays. Subclasses copy their
    ''' own fields.
    ''' </summary>
    Protected Overridable Sub CopyFieldsFrom(ByVal source As ModelBase)
        CreatedDate = source.CreatedDate
        CreatedByAppUserID = source.CreatedByAppUserID
        LastModifiedDate = source.LastModifiedDate
        LastModifiedByAppUserID = source.LastModifiedByAppUserID
    End Sub

    ''' <summary>
    ''' Brings a list up to date with freshly loaded items while keeping the old objects: an old
    ''' item whose ID is in newItems takes that item's fields (CopyFieldsFrom), a new ID is added,
    ''' and an old item missing from newItems is dropped. The order is that of newItems. With no
    ''' old list, newItems is returned as it is.
    ''' </summary>
    Protected Shared Function SynchronizeItems(Of T As ModelBase)(ByVal oldItems As IList(Of T), ByVal newItems As IList(Of T)) As IList(Of T)
        If oldItems Is Nothing OrElse newItems Is Nothing Then
            Return newItems
        End If
        Dim oldByID As Dictionary(Of Integer, T) = oldItems.GroupBy(Function(o) o.ID).ToDictionary(Function(g) g.Key, Function(g) g.First)
        Dim result As New List(Of T)(newItems.Count)
        For Each newItem As T In newItems
            Dim oldItem As T = Nothing
            If oldByID.TryGetValue(newItem.ID, oldItem) Then
                oldItem.CopyFieldsFrom(newItem)
                result.Add(oldItem)
            Else
                result.Add(newItem)
            End If
        Next
        Return result
    End Function

#End Region

End Class
