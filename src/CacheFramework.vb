' Caches objects in memory using three concurrent dictionaries: one entry per type for plain
' objects, one entry per type and integer ID for ICacheableWithID items, and one entry per type
' and ID for lists of such items. A type has to be registered first, through a constructor or the
' AddCacheable methods. Each registration gives a configuration record holding a count limit, an
' in-memory life span, the span after which an entry is rechecked against its source, and the
' callbacks that build items and report their last-modified date. The Retrieve methods look in
' memory first, then optionally in machine-level isolated storage, then call the create callback,
' and finally store the result back. The first entry added to a dictionary starts a background
' task that sleeps for the cleanup interval, evicts expired or excess entries, and reschedules
' itself until that dictionary is empty.
Imports System.Collections.Concurrent
Imports System.Reflection
Imports System.IO.IsolatedStorage
Imports System.Threading
Imports System.Web.Caching
Imports System.Runtime.Serialization
Imports System.Configuration
Imports Tormevo.Framework

''' <summary>
''' The registration dictionaries are plain Dictionary instances filled by constructors and
''' AddCacheable calls. The cached entries live in ConcurrentDictionary instances, because the
''' Retrieve methods and the background cleanup tasks read and change them at the same time.
''' </summary>
Public Class CacheFramework
    ''' <summary>
    ''' These defaults are used only for types matched through AddCacheableBaseType: at most 10
    ''' entries per type, each kept for up to 600 seconds.
    ''' </summary>
    Private Const c_DefaultMaximumItemCount As Integer = 10
    Private Const c_DefaultLifeSpanSeconds As Integer = 600
    ''' <summary>
    ''' Prefix of the marker file whose name ends with the executing assembly's version string. Its
    ''' presence tells the list reader that the stored files were written by the current build.
    ''' </summary>
    Private Const c_VersionFileNamePrefix As String = "Version"

    ''' <summary>
    ''' Sets up the configuration readers and empty caches with no registered types. Types are then
    ''' registered through the AddCacheable methods before anything can be cached.
    ''' </summary>
    Public Sub New()
        ' Read from appSettings on first use only. When CacheCleanupInterval is missing, the
        ' interval is 60 seconds. A value that CInt cannot convert throws when the first cleanup
        ' task asks for it.
        m_CleanupIntervalInSeconds = New Lazy(Of Integer)(Function()
                                                              Dim CleanupInterval As String = ConfigurationManager.AppSettings("CacheCleanupInterval")
                                                              If CleanupInterval Is Nothing Then
                                                                  Return 60
                                                              Else
                                                                  Return CInt(CleanupInterval)
                                                              End If
                                                          End Function)
        ' A missing CacheMaximumDiskSpaceUsage setting gives 1. Other values are converted with
        ' CInt when first read.
        m_MaximumDiskSpaceUsage = New Lazy(Of Integer)(Function()
                                                           Dim MaximumDiskSpaceUsage As String = ConfigurationManager.AppSettings("CacheMaximumDiskSpaceUsage")
                                                           If MaximumDiskSpaceUsage Is Nothing Then
                                                               Return 1
                                                           Else
                                                               Return CInt(MaximumDiskSpaceUsage)
                                                           End If
                                                       End Function)
        ' Isolated storage is switched on only by the exact text "Y". A missing key or any other
        ' value, including a lowercase y, leaves it off for every type.
        m_CacheUtilizesIsolatedStorage = New Lazy(Of Boolean)(Function()
                                                                  Dim CacheUtilizesIsolatedStorage = ConfigurationManager.AppSettings("CacheUtilizesIsolatedStorage")
                                                                  If CacheUtilizesIsolatedStorage Is Nothing Then
                                                                      Return False
                                                                  ElseIf CacheUtilizesIsolatedStorage = "Y" Then
                                                                      Return True
                                                                  Else
                                                                      Return False
                                                                  End If
                                                              End Function)
        ' All three caches are created in every constructor. Items and lists are keyed by the pair
        ' (type, ID); plain objects are keyed by their type alone.
        m_MemoryCacheWithID = New ConcurrentDictionary(Of Tuple(Of Type, Integer), CachedItemWithID)
        m_MemoryCacheListsWithID = New ConcurrentDictionary(Of Tuple(Of Type, Integer), CachedListItemWithID)
        m_MemoryCache = New ConcurrentDictionary(Of Type, CachedItem)
    End Sub

    ''' <summary>
    ''' Registers plain types from tuples of (type, maximum count, seconds to cache). StorageSpan
    ''' stays zero and no callbacks are set, so these types can only be cached through
    ''' Retrieve(Type) or Add.
    ''' </summary>
    Public Sub New(ByVal ParamArray CacheTypes As Tuple(Of Type, Integer, Integer)())
        m_CleanupIntervalInSeconds = New Lazy(Of Integer)(Function()
                                                              Dim CleanupInterval As String = ConfigurationManager.AppSettings("CacheCleanupInterval")
                                                              If CleanupInterval Is Nothing Then
                                                                  Return 60
                                                              Else
                                                                  Return CInt(CleanupInterval)
                                                              End If
                                                          End Function)
        m_MaximumDiskSpaceUsage = New Lazy(Of Integer)(Function()
                                                           Dim MaximumDiskSpaceUsage As String = ConfigurationManager.AppSettings("CacheMaximumDiskSpaceUsage")
                                                           If MaximumDiskSpaceUsage Is Nothing Then
                                                               Return 1
                                                           Else
                                                               Return CInt(MaximumDiskSpaceUsage)
                                                           End If
                                                       End Function)
        m_CacheUtilizesIsolatedStorage = New Lazy(Of Boolean)(Function()
                                                                  Dim CacheUtilizesIsolatedStorage = ConfigurationManager.AppSettings("CacheUtilizesIsolatedStorage")
                                                                  If CacheUtilizesIsolatedStorage Is Nothing Then
                                                                      Return False
                                                                  ElseIf CacheUtilizesIsolatedStorage = "Y" Then
                                                                      Return True
                                                                  Else
                                                                      Return False
                                                                  End If
                                                              End Function)
        m_MemoryCacheWithID = New ConcurrentDictionary(Of Tuple(Of Type, Integer), CachedItemWithID)
        m_MemoryCacheListsWithID = New ConcurrentDictionary(Of Tuple(Of Type, Integer), CachedListItemWithID)
        m_MemoryCache = New ConcurrentDictionary(Of Type, CachedItem)
        ' Dictionary.Add throws if a type is listed twice, which stops construction partway
        ' through the array.
        Array.ForEach(CacheTypes, Sub(CacheType) m_CacheableTypes.Add(CacheType.Item1, New CacheConfigurationItem With {.MaximumItemCount = CacheType.Item2, .LifeSpan = New TimeSpan(0, 0, CacheType.Item3)}))
    End Sub

    ''' <summary>
    ''' Registers ID-keyed types from (type, maximum count, seconds to cache, create function,
    ''' last-modified function). WriteToIsolatedStorage stays False and StorageSpan stays zero, so
    ''' Retrieve(Of T) asks the last-modified function again on any later hit once time has passed.
    ''' </summary>
    Public Sub New(ByVal ParamArray CacheTypes As Tuple(Of Type, Integer, Integer, Func(Of Integer, ICacheableWithID), Func(Of Integer, DateTime))())
        m_CleanupIntervalInSeconds = New Lazy(Of Integer)(Function()
                                                              Dim CleanupInterval As String = ConfigurationManager.AppSettings("CacheCleanupInterval")
                                                              If CleanupInterval Is Nothing Then
                                                                  Return 60
                                                              Else
                                                                  Return CInt(CleanupInterval)
                                                              End If
                                                          End Function)
        m_MaximumDiskSpaceUsage = New Lazy(Of Integer)(Function()
                                                           Dim MaximumDiskSpaceUsage As String = ConfigurationManager.AppSettings("CacheMaximumDiskSpaceUsage")
                                                           If MaximumDiskSpaceUsage Is Nothing Then
                                                               Return 1
                                                           Else
                                                               Return CInt(MaximumDiskSpaceUsage)
                                                           End If
                                                       End Function)
        m_CacheUtilizesIsolatedStorage = New Lazy(Of Boolean)(Function()
                                                                  Dim CacheUtilizesIsolatedStorage = ConfigurationManager.AppSettings("CacheUtilizesIsolatedStorage")
                                                                  If CacheUtilizesIsolatedStorage Is Nothing Then
                                                                      Return False
                                                                  ElseIf CacheUtilizesIsolatedStorage = "Y" Then
                                                                      Return True
                                                                  Else
                                                                      Return False
                                                                  End If
                                                              End Function)
        m_MemoryCacheWithID = New ConcurrentDictionary(Of Tuple(Of Type, Integer), CachedItemWithID)
        m_MemoryCacheListsWithID = New ConcurrentDictionary(Of Tuple(Of Type, Integer), CachedListItemWithID)
        m_MemoryCache = New ConcurrentDictionary(Of Type, CachedItem)
        Array.ForEach(CacheTypes, Sub(CacheType) m_CacheableTypesWithIntegerKey.Add(CacheType.Item1, New CacheConfigurationItem With {.MaximumItemCount = CacheType.Item2, .LifeSpan = New TimeSpan(0, 0, CacheType.Item3), .CreateItemFunction = CacheType.Item4, .GetLastModifiedDateFunction = CacheType.Item5}))
    End Sub

    ''' <summary>
    ''' Registers list types from (type, maximum count, seconds to cache, write-to-storage flag,
    ''' list create function, last-modified function). Merging stays off, so a stale list is dropped
    ''' and rebuilt rather than patched.
    ''' </summary>
    Public Sub New(ByVal ParamArray CacheTypes As Tuple(Of Type, Integer, Integer, Boolean, Func(Of Integer, List(Of ICacheableWithID)), Func(Of Integer, DateTime))())
        m_CleanupIntervalInSeconds = New Lazy(Of Integer)(Function()
                                                              Dim CleanupInterval As String = ConfigurationManager.AppSettings("CacheCleanupInterval")
                                                              If CleanupInterval Is Nothing Then
                                                                  Return 60
                                                              Else
                                                                  Return CInt(CleanupInterval)
                                                              End If
                                                          End Function)
        m_MaximumDiskSpaceUsage = New Lazy(Of Integer)(Function()
                                                           Dim MaximumDiskSpaceUsage As String = ConfigurationManager.AppSettings("CacheMaximumDiskSpaceUsage")
                                                           If MaximumDiskSpaceUsage Is Nothing Then
                                                               Return 1
                                                           Else
                                                               Return CInt(MaximumDiskSpaceUsage)
                                                           End If
                                                       End Function)
        m_CacheUtilizesIsolatedStorage = New Lazy(Of Boolean)(Function()
                                                                  Dim CacheUtilizesIsolatedStorage = ConfigurationManager.AppSettings("CacheUtilizesIsolatedStorage")
                                                                  If CacheUtilizesIsolatedStorage Is Nothing Then
                                                                      Return False
                                                                  ElseIf CacheUtilizesIsolatedStorage = "Y" Then
                                                                      Return True
                                                                  Else
                                                                      Return False
                                                                  End If
                                                              End Function)
        m_MemoryCacheWithID = New ConcurrentDictionary(Of Tuple(Of Type, Integer), CachedItemWithID)
        m_MemoryCacheListsWithID = New ConcurrentDictionary(Of Tuple(Of Type, Integer), CachedListItemWithID)
        m_MemoryCache = New ConcurrentDictionary(Of Type, CachedItem)
        Array.ForEach(CacheTypes, Sub(CacheType) m_CacheableListTypes.Add(CacheType.Item1, New CacheConfigurationListItem With {.MaximumItemCount = CacheType.Item2, .LifeSpan = New TimeSpan(0, 0, CacheType.Item3), .WriteToIsolatedStorage = CacheType.Item4, .CreateItemFunction = CacheType.Item5, .GetLastModifiedDateFunction = CacheType.Item6}))
    End Sub

    ''' <summary>
    ''' Settings for one registered plain or ID-keyed type. The cleanup tasks use MaximumItemCount
    ''' and LifeSpan for eviction, while Retrieve(Of T) uses StorageSpan to decide when to check the
    ''' source.
    ''' </summary>
    Private Class CacheConfigurationItem
        Public MaximumItemCount As Integer

        Public LifeSpan As TimeSpan

        ''' <summary>
        ''' How long an ID-keyed entry is served without checking its source. For example, with 300
        ''' seconds, an entry cached 200 seconds ago is returned as it is.
        ''' </summary>
        Public StorageSpan As TimeSpan

        Public WriteToIsolatedStorage As Boolean

        Public CreateItemFunction As Func(Of Integer, ICacheableWithID)

        Public GetLastModifiedDateFunction As Func(Of Integer, DateTime)
    End Class

    ''' <summary>
    ''' Settings for one registered list type. Only AddCacheableListType sets the merge flag and the
    ''' modified-items function.
    ''' </summary>
    Private Class CacheConfigurationListItem
        Public MaximumItemCount As Integer

        Public LifeSpan As TimeSpan

        Public StorageSpan As TimeSpan

        Public WriteToIsolatedStorage As Boolean

        ''' <summary>
        ''' When True, a stale list is patched with the items returned by GetModifiedItemsFunction
        ''' instead of being removed and rebuilt.
        ''' </summary>
        Public MergeDataRatherThanDeleting As Boolean

        Public CreateItemFunction As Func(Of Integer, IEnumerable(Of ICacheableWithID))

        Public GetLastModifiedDateFunction As Func(Of Integer, DateTime)

        ''' <summary>
        ''' Receives the list ID and the list's stored LastModifiedTime and returns the items
        ''' changed since that time.
        ''' </summary>
        Public GetModifiedItemsFunction As Func(Of Integer, DateTime, IEnumerable(Of ICacheableWithID))
    End Class

    ''' <summary>
    ''' Entry of the per-type cache. CacheTime is set when the entry is created, and it is the value
    ''' that cleanup compares against LifeSpan.
    ''' </summary>
    Public Class CachedItem
        Public Property Item As Object
        Public Property CacheTime As DateTime
    End Class

    ''' <summary>
    ''' The data contract lets the same entry be written to and read back from isolated storage. The
    ''' item's concrete type is passed to the serializer as a known type.
    ''' </summary>
    <Serializable>
    <DataContract>
    Public Class CachedItemWithID
        <DataMember>
        Public Property Item As ICacheableWithID
        <DataMember>
        Public Property CacheTime As DateTime
    End Class

    ''' <summary>
    ''' LastModifiedTime holds the newest LastModifiedDate among the items. RetrieveList compares it
    ''' with the source's date to detect changes.
    ''' </summary>
    <Serializable>
    <DataContract>
    Public Class CachedListItemWithID
        <DataMember>
        Public Property Item As IEnumerable(Of ICacheableWithID)
        <DataMember>
        Public Property CacheTime As DateTime
        <DataMember>
        Public Property LastModifiedTime As DateTime
    End Class

    ''' <summary>
    ''' Plain types registered by the first-style constructor or by the three-argument
    ''' AddCacheableType.
    ''' </summary>
    Private m_CacheableTypes As New Dictionary(Of Type, CacheConfigurationItem)
    Private m_CacheableListTypes As New Dictionary(Of Type, CacheConfigurationListItem)
    ''' <summary>
    ''' ID-keyed types. GetCachingConfigurationItem checks m_CacheableTypes first, so a type
    ''' registered in both dictionaries uses the plain settings.
    ''' </summary>
    Private m_CacheableTypesWithIntegerKey As New Dictionary(Of Type, CacheConfigurationItem)
    ''' <summary>
    ''' Types whose subclasses get default settings without a registration of their own.
    ''' </summary>
    Private m_CacheableBaseTypes As New List(Of Type)
    ''' <summary>
    ''' Each handle is Nothing when no cleanup loop is running for its cache. The _Add methods start
    ''' a loop only when the handle is Nothing, and a loop that finds its cache empty after a pass
    ''' sets the handle back to Nothing.
    ''' </summary>
    Private m_CleanUpTask As Task = Nothing
    Private m_CleanUpWithIDTask As Task = Nothing
    Private m_CleanUpListTask As Task = Nothing
    ''' <summary>
    ''' Lazy, so that appSettings are read only when a value is first needed.
    ''' </summary>
    Private m_CleanupIntervalInSeconds As Lazy(Of Integer)
    Private m_MaximumDiskSpaceUsage As Lazy(Of Integer)
    Private m_CacheUtilizesIsolatedStorage As Lazy(Of Boolean)

    Private m_MemoryCacheWithID As ConcurrentDictionary(Of Tuple(Of Type, Integer), CachedItemWithID)
    Private m_MemoryCacheListsWithID As ConcurrentDictionary(Of Tuple(Of Type, Integer), CachedListItemWithID)
    Private m_MemoryCache As ConcurrentDictionary(Of Type, CachedItem)

    ''' <summary>
    ''' Returns a list taken at call time. Later changes to the cache do not alter the list, but the
    ''' entries in it are the same objects the cache holds.
    ''' </summary>
    Public ReadOnly Property CachedItems As List(Of CachedItem)
        Get
            Return m_MemoryCache.Values.Select(Function(_Item) _Item).ToList()
        End Get
    End Property

    Public ReadOnly Property CachedListItems As List(Of CachedListItemWithID)
        Get
            Return m_MemoryCacheListsWithID.Values.Select(Function(_Item) _Item).ToList()
        End Get
    End Property

    Public ReadOnly Property CachedItemsWithID As List(Of CachedItemWithID)
        Get
            Return m_MemoryCacheWithID.Values.Select(Function(_Item) _Item).ToList()
        End Get
    End Property

    ''' <summary>
    ''' Registers a plain type with no callbacks. Dictionary.Add throws if the type is already in
    ''' m_CacheableTypes.
    ''' </summary>
    Public Sub AddCacheableType(ByVal T As Type, ByVal MaximumItemCount As Integer, ByVal SecondsToCache As Integer)
        m_CacheableTypes.Add(T, New CacheConfigurationItem With {.MaximumItemCount = MaximumItemCount, .LifeSpan = New TimeSpan(0, 0, SecondsToCache)})
    End Sub

    ''' <summary>
    ''' Registers an ID-keyed type with full settings. For example, SecondsToStore of 300 means a
    ''' cached item is served for 300 seconds after its CacheTime before its last-modified date is
    ''' checked.
    ''' </summary>
    Public Sub AddCacheableType(ByVal T As Type, ByVal MaximumItemCount As Integer, ByVal SecondsToCache As Integer, ByVal SecondsToStore As Integer, ByVal WriteToIsolatedStorage As Boolean, ByVal CreateFunction As Func(Of Integer, ICacheableWithID), ByVal GetLastModifiedDateFunction As Func(Of Integer, DateTime))
        m_CacheableTypesWithIntegerKey.Add(T, New CacheConfigurationItem With {.MaximumItemCount = MaximumItemCount, .LifeSpan = New TimeSpan(0, 0, SecondsToCache), .StorageSpan = New TimeSpan(0, 0, SecondsToStore), .WriteToIsolatedStorage = WriteToIsolatedStorage, .CreateItemFunction = CreateFunction, .GetLastModifiedDateFunction = GetLastModifiedDateFunction})
    End Sub

    ''' <summary>
    ''' Registers a list type. RetrieveList calls MergeFunction directly whenever it merges, so
    ''' MergeFunction is needed whenever MergeChangedData is True.
    ''' </summary>
    Public Sub AddCacheableListType(ByVal T As Type, ByVal MaximumItemCount As Integer, ByVal SecondsToCache As Integer, ByVal SecondsToStore As Integer, ByVal WriteToIsolatedStoarage As Boolean, ByVal CreateFunction As Func(Of Integer, IEnumerable(Of ICacheableWithID)), ByVal GetLastModifiedDateFunction As Func(Of Integer, DateTime), Optional ByVal MergeChangedData As Boolean = False, Optional MergeFunction As Func(Of Integer, DateTime, IEnumerable(Of ICacheableWithID)) = Nothing)
        m_CacheableListTypes.Add(T, New CacheConfigurationListItem With {.MaximumItemCount = MaximumItemCount, .LifeSpan = New TimeSpan(0, 0, SecondsToCache), .MergeDataRatherThanDeleting = MergeChangedData, .StorageSpan = New TimeSpan(0, 0, SecondsToStore), .WriteToIsolatedStorage = WriteToIsolatedStoarage, .CreateItemFunction = CreateFunction, .GetLastModifiedDateFunction = GetLastModifiedDateFunction, .GetModifiedItemsFunction = MergeFunction})
    End Sub

    ''' <summary>
    ''' IsSubclassOf is false for the type itself, so only types derived from T receive the default
    ''' settings, and T itself does not.
    ''' </summary>
    Public Sub AddCacheableBaseType(ByVal T As Type)
        m_CacheableBaseTypes.Add(T)
    End Sub

    ''' <summary>
    ''' Returns the per-type cached object. On a miss, it creates a new instance and caches it only
    ''' when the type is configured and the object allows caching. A Nothing type gives Nothing.
    ''' </summary>
    Public Function Retrieve(ByVal T As Type) As Object
        If T Is Nothing Then Return Nothing
        Dim CachingConfigurationItem As CacheConfigurationItem = GetCachingConfigurationItem(T)
        Dim CachedItem As CachedItem = Nothing
        m_MemoryCache.TryGetValue(T, CachedItem)
        If CachedItem Is Nothing Then
            ' BindingFlags.CreateInstance runs the type's parameterless constructor, so a type
            ' without one throws here.
            CachedItem = New CachedItem() With {.Item = T.InvokeMember("New", BindingFlags.CreateInstance, Nothing, Nothing, Nothing),
                                                .CacheTime = TormevoDateTime.Now}
            ' An object can opt out of caching by exposing an IsCachable property that is False.
            ' Objects without that property are cached.
            Dim builtInCaching As Boolean = IsItemCachable(CachedItem.Item)
            ' Unconfigured or opted-out types are built afresh on every call, and the new instance
            ' is still returned.
            If CachingConfigurationItem IsNot Nothing AndAlso builtInCaching Then _Add(CachedItem.Item)
        End If
        Return CachedItem.Item
    End Function

    ''' <summary>
    ''' Looks up an item by type and ID. It checks memory first, then isolated storage when storage
    ''' is on both globally and for the type, then the create callback. A hit older than StorageSpan
    ''' is checked against the source's date before it is used.
    ''' </summary>
    Public Function Retrieve(Of T As ICacheableWithID)(ByVal ID As Integer) As T
        Dim Type As Type = GetType(T)
        Dim CachingConfigurationItem As CacheConfigurationItem = GetCachingConfigurationItem(Type)
        ' The key uses GetType(T), while _Add keys by the item's runtime type. The two keys match
        ' only when the stored item's runtime type is exactly T; otherwise each call misses
        ' memory.
        Dim Tpl = Tuple.Create(Type, ID)
        Dim CachedItem As CachedItemWithID = Nothing
        m_MemoryCacheWithID.TryGetValue(Tpl, CachedItem)
        Dim ItemWasReadFromIsolatedStorage As Boolean = False
        'Read from IsolatedStorage
        If m_CacheUtilizesIsolatedStorage.Value AndAlso CachingConfigurationItem.WriteToIsolatedStorage AndAlso CachedItem Is Nothing Then
            ' Gives Nothing when the file is missing or empty, and also when the file cannot be
            ' deserialized.
            CachedItem = ReadFromIsolatedStorage(Type, ID)
            'Make this item be stored in-memory
            If CachedItem IsNot Nothing Then ItemWasReadFromIsolatedStorage = True
        End If
        ' MinValue stands for "no source date fetched". It is replaced only when the staleness
        ' check below runs, and it is later used to raise a newly built item's date.
        Dim LastModifiedDate As DateTime = DateTime.MinValue
        'Verify that it's still current
        If CachedItem IsNot Nothing Then
            ' For example, with a StorageSpan of 300 seconds, an entry cached 360 seconds ago is
            ' checked against the source. Types registered without SecondsToStore have a zero
            ' StorageSpan, so they are checked on any hit with elapsed time. Types registered
            ' without a last-modified function (simply or through a base type) are not checked.
            If TormevoDateTime.Now.Subtract(CachedItem.CacheTime) > CachingConfigurationItem.StorageSpan AndAlso CachingConfigurationItem.GetLastModifiedDateFunction IsNot Nothing Then
                'Either need to kick it out, or kick it out and reload it.
                LastModifiedDate = CachingConfigurationItem.GetLastModifiedDateFunction.Invoke(ID)
                ' For example, a cached item dated 10:00 against a source date of 10:05 is dropped
                ' and rebuilt below. Equal dates keep the item and restart its StorageSpan.
                If CachedItem.Item.LastModifiedDate < LastModifiedDate Then
                    ' Only the memory entry is removed. When storage is on, the rebuild below
                    ' overwrites the stored file with FileMode.Create.
                    m_MemoryCacheWithID.TryRemove(Tpl, CachedItem)
                    CachedItem = Nothing
                Else
                    'we haven't modified it in a long time.  Reset it's cache time for next check
                    CachedItem.CacheTime = TormevoDateTime.Now
                End If
            End If
        End If
        ' Only registered types reach the build and store steps. An unregistered type returns
        ' whatever was found in memory.
        If CachingConfigurationItem IsNot Nothing Then
            ' An item read from storage is added with ID 0, so its memory key is the item's own ID
            ' rather than the requested one.
            If CachedItem Is Nothing Then
                'hmm.. so we didn't get it in the cache, nor in storage locally.  Time to go get it the hard way.
                CachedItem = New CachedItemWithID() With {.Item = CachingConfigurationItem.CreateItemFunction?.Invoke(ID),
                                                          .CacheTime = TormevoDateTime.Now}
                ' A Nothing result, as from a type registered without a create function, is
                ' returned to the caller and is not kept in memory.
                If CachedItem.Item IsNot Nothing Then
                    ' Raises the new item's date to the source date that was just read. Without
                    ' this, an item whose own date lags the source would be seen as stale again at
                    ' the next check.
                    If CachedItem.Item.LastModifiedDate < LastModifiedDate Then CachedItem.Item.LastModifiedDate = LastModifiedDate
                    _Add(CachedItem.Item, ID) 'make sure we add it back with a valid ID in case the above returns a NULL ID (which can actually happen!)
                End If
                'Save to IsolatedStorage if desired
                If m_CacheUtilizesIsolatedStorage.Value AndAlso CachingConfigurationItem.WriteToIsolatedStorage Then WriteToIsolatedStorage(Type, ID, CachedItem)
            ElseIf ItemWasReadFromIsolatedStorage Then
                'make sure this goes into the in-memory cache as well.  
                _Add(CachedItem.Item, 0)
            End If
        End If
        ' On a build, this returns the create function's result, even when that result is Nothing.
        Return CachedItem.Item
    End Function

    ''' <summary>
    ''' Follows the same flow as Retrieve(Of T) for whole lists, keyed by type and list ID. It can
    ''' also patch a stale list with changed items instead of rebuilding it.
    ''' </summary>
    Public Function RetrieveList(Of T As ICacheableWithID)(ByVal ID As Integer) As IEnumerable(Of ICacheableWithID)
        Dim Type As Type = GetType(T)
        ' Only explicit list registrations apply here; base types are not consulted.
        Dim CachingConfigurationItem As CacheConfigurationListItem = GetCachingConfigurationListItem(Type)
        Dim Tpl = Tuple.Create(Type, ID)
        Dim CachedItem As CachedListItemWithID = Nothing
        m_MemoryCacheListsWithID.TryGetValue(Tpl, CachedItem)
        Dim ReadFromIsolatedStorage As Boolean = False
        'Read from IsolatedStorage
        If m_CacheUtilizesIsolatedStorage.Value AndAlso CachingConfigurationItem.WriteToIsolatedStorage AndAlso CachedItem Is Nothing Then
            CachedItem = ReadListFromIsolatedStorage(Type, ID)
            'Make this item be stored in-memory
            If CachedItem IsNot Nothing Then
                ReadFromIsolatedStorage = True
                ' A stored list's LastModifiedTime is recomputed as the newest item date. For
                ' example, items dated 09:00 and 09:30 give 09:30. Max throws on a list with no
                ' items.
                CachedItem.LastModifiedTime = CachedItem.Item.Max(Function(_i) _i.LastModifiedDate)
            End If
        End If
        Dim Merging As Boolean = False
        ' Stays at its default unless the staleness check runs.
        Dim LastModifiedDate As DateTime
        'Verify that it's still current
        If CachedItem IsNot Nothing Then
            ' With a zero StorageSpan, as set by the list constructor, every hit after any elapsed
            ' time queries the source's last-modified date.
            If TormevoDateTime.Now.Subtract(CachedItem.CacheTime) > CachingConfigurationItem.StorageSpan Then
                'Either need to kick it out, or kick it out and reload it.
                LastModifiedDate = GetCachingConfigurationListItem(Type).GetLastModifiedDateFunction.Invoke(ID)
                ' For example, a list whose newest item is dated 09:30, against a source date of
                ' 09:45, counts as changed and is either merged or dropped.
                If CachedItem.LastModifiedTime < LastModifiedDate Then
                    If CachingConfigurationItem.MergeDataRatherThanDeleting Then
                        ' A merged entry stays in memory and is patched in place below, so callers
                        ' holding it see the new items.
                        Merging = True
                    Else
                        ' Only the memory entry is removed. The rebuild below overwrites the
                        ' stored file when storage is on.
                        m_MemoryCacheListsWithID.TryRemove(Tpl, CachedItem)
                        CachedItem = Nothing
                    End If
                Else
                    'we haven't modified it in a long time.  Reset it's cache time for next check
                    CachedItem.CacheTime = TormevoDateTime.Now
                End If
            End If
        End If
        Dim itemstoperhapsmerge As IEnumerable(Of ICacheableWithID)
        If CachingConfigurationItem IsNot Nothing Then
            ' Merging is only set for a list that is still held, so CachedItem is not Nothing in
            ' this branch.
            If Merging Then
                'in this case, we want to go get the items that have been modified and get them.  
                itemstoperhapsmerge = GetCachingConfigurationListItem(Type).GetModifiedItemsFunction.Invoke(ID, CachedItem.LastModifiedTime)
                ' A Nothing result leaves the items as they are. The times are still refreshed
                ' below, so the next merge check waits another StorageSpan.
                If itemstoperhapsmerge IsNot Nothing Then
                    'first, assuming they aren't deleted, remove them from the cache (which will be added below again later)
                    Dim modifiedids As List(Of Integer)
                    ' Collects the IDs of the changed items. These decide which cached copies are
                    ' replaced.
                    modifiedids = New List(Of Integer)
                    For Each i As ICacheableWithID In itemstoperhapsmerge
                        modifiedids.Add(i.ID)
                    Next
                    'eliminate all records from the cache that are going to be modified 
                    Dim newcacheditems As List(Of ICacheableWithID)
                    ' Keeps the cached items whose ID is not among the changed ones, then appends
                    ' the changed items, so each changed item replaces its old copy. For example,
                    ' cached IDs 1, 2, 3 with changes for 2 and 4 give 1, 3, 2, 4.
                    newcacheditems = CachedItem.Item.Where(Function(_i) modifiedids.Contains(_i.ID) = False).ToList()
                    For Each i As ICacheableWithID In itemstoperhapsmerge
                        newcacheditems.Add(i)
                    Next
                    CachedItem.Item = newcacheditems
                End If

                ' An empty merged list is returned without being re-added or written to storage.
                If CachedItem.Item.Count > 0 Then
                    ' The new LastModifiedTime is the newest item date. Later merges ask the
                    ' source for changes after this time.
                    LastModifiedDate = CachedItem.Item.Max(Function(_i) _i.LastModifiedDate)
                    CachedItem.CacheTime = TormevoDateTime.Now
                    CachedItem.LastModifiedTime = LastModifiedDate
                    ' When the list came from memory, the key already exists, so AddOrUpdate keeps
                    ' the patched entry and only resets its CacheTime. A list read from storage is
                    ' added here as a new entry.
                    _AddList(CachedItem.Item, Type, ID, LastModifiedDate)
                    'Save to IsolatedStorage if desired
                    If m_CacheUtilizesIsolatedStorage.Value AndAlso CachingConfigurationItem.WriteToIsolatedStorage Then WriteListToIsolatedStorage(Type, ID, CachedItem)
                End If
            ElseIf CachedItem Is Nothing Then
                'hmm.. so we didn't get it in the cache, nor in storage locally.  Time to go get it the hard way.
                CachedItem = New CachedListItemWithID()
                ' A list built with no items is returned but not cached or written, so the next
                ' call builds it again.
                CachedItem.Item = GetCachingConfigurationListItem(Type).CreateItemFunction.Invoke(ID)
                If CachedItem.Item.Count > 0 Then
                    LastModifiedDate = CachedItem.Item.Max(Function(_i) _i.LastModifiedDate)
                    CachedItem.CacheTime = TormevoDateTime.Now
                    CachedItem.LastModifiedTime = LastModifiedDate
                    ' The list's newest item date is stored as LastModifiedTime, and it becomes
                    ' the baseline for later staleness checks.
                    _AddList(CachedItem.Item, Type, ID, LastModifiedDate)
                    'Save to IsolatedStorage if desired
                    If m_CacheUtilizesIsolatedStorage.Value AndAlso CachingConfigurationItem.WriteToIsolatedStorage Then WriteListToIsolatedStorage(Type, ID, CachedItem)
                End If
            ElseIf ReadFromIsolatedStorage Then
                'make sure this goes into the in-memory cache as well.  
                _AddList(CachedItem.Item, Type, ID, CachedItem.LastModifiedTime)
            End If
        End If

        ' Returns the item collection itself, not a copy, so a caller that changes it changes the
        ' cached list.
        RetrieveList = CachedItem.Item
    End Function

    ''' <summary>
    ''' A value whose static type implements ICacheableWithID goes to the other overload. This
    ''' overload handles other objects.
    ''' </summary>
    Public Sub Add(ByVal Value As Object)
        _Add(Value)
    End Sub

    ''' <summary>
    ''' Adds with ID 0, so the entry is keyed by the item's own ID.
    ''' </summary>
    Public Sub Add(ByVal Value As ICacheableWithID)
        _Add(Value, 0)
    End Sub

    Private Sub _Add(ByVal Value As Object)
        ' GetType is called on Value, so Value must not be Nothing.
        Dim Type As Type = Value.GetType
        Dim CachingConfigurationItem As CacheConfigurationItem = GetCachingConfigurationItem(Type)
        If CachingConfigurationItem Is Nothing Then Return
        ' When the type already has an entry, the update function returns the old one. The new
        ' value is then discarded and the old CacheTime kept until the entry is evicted or
        ' removed.
        m_MemoryCache.AddOrUpdate(Type, New CachedItem With {.Item = Value, .CacheTime = TormevoDateTime.Now}, Function(Key, OldValue) OldValue)
        ' Starts the per-type cleanup loop when none is running.
        If m_CleanUpTask Is Nothing Then m_CleanUpTask = Task.Factory.StartNew(AddressOf CleanUp)

    End Sub

    ''' <summary>
    ''' Stores an ID-keyed item only if its runtime type has settings, whether from a direct or a
    ''' base-type registration.
    ''' </summary>
    Private Sub _Add(ByVal Value As ICacheableWithID, Optional ByVal ID As Integer = 0)
        Dim CachingConfigurationItem As CacheConfigurationItem = GetCachingConfigurationItem(Value.GetType)
        If CachingConfigurationItem Is Nothing Then Return

        'We use the passed in ID because sometimes items that do not have IDs in the database will be requested,
        'and the passed in ID is what's used to get it, not what's in the items's ID field
        Dim Tpl As Tuple(Of Type, Integer) = Nothing
        ' For example, a call with ID 42 keys the entry as (type, 42) whatever Value.ID holds. An
        ' ID of 0 or below falls back to Value.ID.
        If ID > 0 Then
            Tpl = New Tuple(Of Type, Integer)(Value.GetType, ID)
        Else
            Tpl = New Tuple(Of Type, Integer)(Value.GetType, Value.ID)
        End If

        ' On an existing key, the stored item is kept and only its CacheTime is refreshed, so a
        ' newer object under the same key does not replace the cached one.
        m_MemoryCacheWithID.AddOrUpdate(Tpl, New CachedItemWithID With {.Item = Value, .CacheTime = TormevoDateTime.Now}, Function(Key, OldValue)
                                                                                                                            OldValue.CacheTime = TormevoDateTime.Now
                                                                                                                            Return OldValue
                                                                                                                        End Function)
        ' Starts the ID-keyed cleanup loop when none is running.
        If m_CleanUpWithIDTask Is Nothing Then m_CleanUpWithIDTask = Task.Factory.StartNew(AddressOf CleanUpWithID)
    End Sub

    ''' <summary>
    ''' Follows the same rule as _Add: an existing list entry keeps its items and LastModifiedTime
    ''' and only gets a fresh CacheTime.
    ''' </summary>
    Private Sub _AddList(ByVal Value As IEnumerable(Of ICacheableWithID), ByVal T As Type, ByVal ID As Integer, ByVal MaxTime As DateTime)
        Dim CachingConfigurationItem As CacheConfigurationListItem = GetCachingConfigurationListItem(T)
        If CachingConfigurationItem Is Nothing Then Return
        Dim Tpl As New Tuple(Of Type, Integer)(T, ID)
        Dim cv As CachedListItemWithID = New CachedListItemWithID With {.Item = Value, .CacheTime = TormevoDateTime.Now, .LastModifiedTime = MaxTime}
        m_MemoryCacheListsWithID.AddOrUpdate(Tpl, cv, Function(Key, OldValue)
                                                          OldValue.CacheTime = TormevoDateTime.Now
                                                          Return OldValue
                                                      End Function)
        If m_CleanUpListTask Is Nothing Then m_CleanUpListTask = Task.Factory.StartNew(AddressOf CleanUpListWithID)
    End Sub

    ''' <summary>
    ''' Removes the entry for the value's runtime type, whatever object is stored there. Isolated
    ''' storage is not touched.
    ''' </summary>
    Public Sub Remove(ByVal Value As Object)
        Dim CachedItem As CachedItem = Nothing
        m_MemoryCache.TryRemove(Value.GetType, CachedItem)
    End Sub

    ''' <summary>
    ''' Keys by Value.ID, so it misses an entry that was stored under a different requested ID. The
    ''' overload with an explicit ID covers that case.
    ''' </summary>
    Public Sub Remove(ByVal Value As ICacheableWithID)
        Dim Type As Type = Value.GetType
        Dim CachedItem As CachedItemWithID = Nothing
        m_MemoryCacheWithID.TryRemove(New Tuple(Of Type, Integer)(Type, Value.ID), CachedItem)
    End Sub

    ''' <summary>
    ''' Uses the given ID with the value's runtime type, matching entries added through _Add with a
    ''' positive ID.
    ''' </summary>
    Public Sub Remove(ByVal Value As ICacheableWithID, ByVal ID As Integer)
        Dim Type As Type = Value.GetType
        Dim CachedItem As CachedItemWithID = Nothing
        m_MemoryCacheWithID.TryRemove(New Tuple(Of Type, Integer)(Type, ID), CachedItem)
    End Sub

    ''' <summary>
    ''' Removes an ID-keyed entry from memory only. A stored file for it stays in isolated storage.
    ''' </summary>
    Public Sub Remove(ByVal Type As Type, ByVal ID As Integer)
        Dim CachedItem As CachedItemWithID = Nothing
        m_MemoryCacheWithID.TryRemove(New Tuple(Of Type, Integer)(Type, ID), CachedItem)
    End Sub

    ''' <summary>
    ''' Removes the list from memory and also deletes its stored file, so the next RetrieveList
    ''' rebuilds it from the create function.
    ''' </summary>
    Public Sub RemoveList(type As Type, typeID As Integer)
        Dim CachedItem As CachedListItemWithID = Nothing
        m_MemoryCacheListsWithID.TryRemove(New Tuple(Of Type, Integer)(type, typeID), CachedItem)
        DeleteFromIsolatedStorage(type, typeID)
    End Sub

    ''' <summary>
    ''' Deletes stored files only for keys currently held in memory. Files for entries already
    ''' evicted or never loaded stay in the store.
    ''' </summary>
    Public Sub DeleteIsolatedStorage()
        For Each _Item As KeyValuePair(Of Tuple(Of Type, Integer), CachedListItemWithID) In m_MemoryCacheListsWithID
            DeleteFromIsolatedStorage(_Item.Key.Item1, _Item.Key.Item2)
        Next
        For Each _Item As KeyValuePair(Of Tuple(Of Type, Integer), CachedItemWithID) In m_MemoryCacheWithID
            DeleteFromIsolatedStorage(_Item.Key.Item1, _Item.Key.Item2)
        Next
    End Sub

    ''' <summary>
    ''' Lookup order is plain registrations, then ID-keyed registrations, then base types. A
    ''' base-type match builds a fresh default record on each call, so it has no callbacks, a zero
    ''' StorageSpan and storage writing off.
    ''' </summary>
    Private Function GetCachingConfigurationItem(ByVal T As Type) As CacheConfigurationItem
        If m_CacheableTypes.ContainsKey(T) Then
            Return m_CacheableTypes(T)
        ElseIf m_CacheableTypesWithIntegerKey.ContainsKey(T) Then
            Return m_CacheableTypesWithIntegerKey(T)
        Else
            Dim CacheConfigurationItem As CacheConfigurationItem = Nothing
            ' Every base type is tested. When several match, the last one in the list sets the
            ' record, though all give the same defaults.
            m_CacheableBaseTypes.ForEach(Sub(BaseType)
                                             If T.IsSubclassOf(BaseType) Then
                                                 CacheConfigurationItem = _
                                                     New CacheConfigurationItem With {.MaximumItemCount = c_DefaultMaximumItemCount, _
                                                                                      .LifeSpan = New TimeSpan(0, 0, c_DefaultLifeSpanSeconds)}
                                             End If
                                         End Sub)
            ' Nothing when the type matches no registration. Callers treat this as "do not cache".
            Return CacheConfigurationItem
        End If
    End Function

    ''' <summary>
    ''' Only explicit list registrations count. An unregistered type gives Nothing.
    ''' </summary>
    Private Function GetCachingConfigurationListItem(ByVal T As Type) As CacheConfigurationListItem
        If m_CacheableListTypes.ContainsKey(T) Then
            Return m_CacheableListTypes(T)
        Else
            Dim CacheConfigurationItem As CacheConfigurationListItem = Nothing
            Return CacheConfigurationItem
        End If
    End Function

    ''' <summary>
    ''' Runs as a background task. It waits one cleanup interval, marks keys to evict, removes them,
    ''' and starts a new task for the next pass while entries remain.
    ''' </summary>
    Private Sub CleanUp()
        If m_MemoryCache.Count = 0 Then Return
        ' The setting is in seconds. For example, the default of 60 gives a 60000 ms sleep, during
        ' which new entries can arrive.
        Thread.Sleep(m_CleanupIntervalInSeconds.Value * 1000)
        Dim DeadItemsBag As New ConcurrentBag(Of Type)
        Try
            ' Groups entries by type. Because this cache is keyed by type alone, each group holds
            ' exactly one entry.
            Dim Groups = From _Group In m_MemoryCache
                         Let Type = _Group.Key
                         Group _Group By Type Into g = Group
                         Select g, Type
            Groups.AsParallel() _
                  .ForAll(Sub(Group)
                              Dim CachingConfigurationItem As CacheConfigurationItem = GetCachingConfigurationItem(Group.Type)
                              ' Count limit: entries are ranked newest CacheTime first, and those
                              ' past MaximumItemCount are marked. For example, 12 entries with a
                              ' limit of 10 mark the two oldest.
                              If Group.g.Count > CachingConfigurationItem.MaximumItemCount Then _
                                      Group.g.OrderByDescending(Function(_Item) _Item.Value.CacheTime) _
                                             .Skip(CachingConfigurationItem.MaximumItemCount) _
                                             .Select(Function(_Item) _Item.Key) _
                                             .AsParallel() _
                                             .ForAll(Sub(Key) DeadItemsBag.Add(Key))
                              ' Age limit: any entry older than LifeSpan is marked. A key can be
                              ' marked by both rules, in which case its second TryRemove finds
                              ' nothing.
                              Group.g.AsParallel() _
                                     .ForAll(Sub(Item)
                                                 If TormevoDateTime.Now.Subtract(Item.Value.CacheTime) > CachingConfigurationItem.LifeSpan Then DeadItemsBag.Add(Item.Key)
                                             End Sub)
                          End Sub)
            Dim Value As CachedItem = Nothing
            ' Removal happens after all marking, so the count and age checks see the same
            ' snapshot.
            DeadItemsBag.AsParallel().ForAll(Sub(Key) m_MemoryCache.TryRemove(Key, Value))
        Catch ex As Exception
            ' A failure during a pass is logged, and the loop still reschedules below.
            Logging.Logs.TormevoUnhandledException.Log(ex, Logging.NavModules.None)
        End Try
        ' Another pass is started only while entries remain; otherwise the handle is cleared so
        ' the next add restarts the loop.
        If m_MemoryCache.Count() > 0 Then
            Task.Factory.StartNew(AddressOf CleanUp)
        Else
            m_CleanUpTask = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Performs the same pass as CleanUp over the ID-keyed cache. Here a type can hold many
    ''' entries, so the count limit caps how many IDs of one type stay in memory.
    ''' </summary>
    Private Sub CleanUpWithID()
        If m_MemoryCacheWithID.Count = 0 Then Return
        'there may be multiple ids at a time loaded here, so we can take our time with this then
        Thread.Sleep(m_CleanupIntervalInSeconds.Value * 1000)
        Dim DeadItemsBag As New ConcurrentBag(Of Tuple(Of Type, Integer))
        Try
            Dim Groups = From _Group In m_MemoryCacheWithID
                         Let Type = _Group.Key.Item1
                         Group _Group By Type Into g = Group
                         Select g, Type
            Groups.AsParallel() _
                  .ForAll(Sub(Group)
                              ' Settings come from GetCachingConfigurationItem, so base-type
                              ' matches use the defaults of 10 entries and 600 seconds.
                              Dim CachingConfigurationItem As CacheConfigurationItem = GetCachingConfigurationItem(Group.Type)
                              If Group.g.Count > CachingConfigurationItem.MaximumItemCount Then _
                                   Group.g.OrderByDescending(Function(_Item) _Item.Value.CacheTime) _
                                          .Skip(CachingConfigurationItem.MaximumItemCount) _
                                          .Select(Function(_Item) _Item.Key) _
                                          .AsParallel() _
                                          .ForAll(Sub(Key) DeadItemsBag.Add(Key))
                              Group.g.AsParallel() _
                                     .ForAll(Sub(Item)
                                                 ' Age is measured from CacheTime, which _Add and the
                                                 ' staleness check refresh. Entries that are read
                                                 ' often and stay current can therefore outlive
                                                 ' LifeSpan.
                                                 If TormevoDateTime.Now.Subtract(Item.Value.CacheTime) > CachingConfigurationItem.LifeSpan Then DeadItemsBag.Add(Item.Key)
                                             End Sub)
                          End Sub)
            Dim Value As CachedItemWithID = Nothing
            DeadItemsBag.AsParallel().ForAll(Sub(Key) m_MemoryCacheWithID.TryRemove(Key, Value))
        Catch ex As Exception
            Logging.Logs.TormevoUnhandledException.Log(ex, Logging.NavModules.None)
        End Try
        If m_MemoryCacheWithID.Count() > 0 Then
            Task.Factory.StartNew(AddressOf CleanUpWithID)
        Else
            m_CleanUpWithIDTask = Nothing
        End If
    End Sub

    ''' <summary>
    ''' Performs the same pass over the list cache, with limits taken from the list registrations.
    ''' </summary>
    Private Sub CleanUpListWithID()
        If m_MemoryCacheListsWithID.Count = 0 Then Return
        'there may be multiple ids at a time loaded here, so we can take our time with this then
        Thread.Sleep(m_CleanupIntervalInSeconds.Value * 1000)
        Dim DeadItemsBag As New ConcurrentBag(Of Tuple(Of Type, Integer))
        Try
            Dim Groups = From _Group In m_MemoryCacheListsWithID
                         Let Type = _Group.Key.Item1
                         Group _Group By Type Into g = Group
                         Select g, Type
            Groups.AsParallel() _
                  .ForAll(Sub(Group)
                              ' List entries keep their settings from AddCacheableListType or the
                              ' list constructor.
                              Dim CachingConfigurationItem As CacheConfigurationListItem = GetCachingConfigurationListItem(Group.Type)
                              If Group.g.Count > CachingConfigurationItem.MaximumItemCount Then _
                                   Group.g.OrderByDescending(Function(_Item) _Item.Value.CacheTime) _
                                          .Skip(CachingConfigurationItem.MaximumItemCount) _
                                          .Select(Function(_Item) _Item.Key) _
                                          .AsParallel() _
                                          .ForAll(Sub(Key) DeadItemsBag.Add(Key))
                              Group.g.AsParallel() _
                                     .ForAll(Sub(Item)
                                                 ' CacheTime is refreshed by _AddList and by a passed
                                                 ' staleness check, so age counts from the latest of
                                                 ' those.
                                                 If TormevoDateTime.Now.Subtract(Item.Value.CacheTime) > CachingConfigurationItem.LifeSpan Then DeadItemsBag.Add(Item.Key)
                                             End Sub)
                          End Sub)
            Dim Value As CachedListItemWithID = Nothing
            DeadItemsBag.AsParallel().ForAll(Sub(Key) m_MemoryCacheListsWithID.TryRemove(Key, Value))
        Catch ex As Exception
            Logging.Logs.TormevoUnhandledException.Log(ex, Logging.NavModules.None)
        End Try
        If m_MemoryCacheListsWithID.Count() > 0 Then
            Task.Factory.StartNew(AddressOf CleanUpListWithID)
        Else
            m_CleanUpListTask = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The file name is the type's short name followed by the ID. For example, a type named Order
    ''' with ID 7 gives Order7. Item and list files use the same scheme.
    ''' </summary>
    Private Function CreateIsolatedStorageFileName(ByVal T As Type, ByVal ID As Integer) As String
        Return T.Name & ID.ToString
    End Function

    ''' <summary>
    ''' The name is the version prefix plus the executing assembly's version string, so a new build
    ''' looks for a different marker name.
    ''' </summary>
    Private Function CreateVersionNumberFileName() As String
        Return c_VersionFileNamePrefix & Assembly.GetExecutingAssembly.GetName.Version.ToString
    End Function

    ''' <summary>
    ''' Reads from the machine-scoped store for this assembly. Unlike the list reader, it does not
    ''' check the version marker before reading.
    ''' </summary>
    Private Function ReadFromIsolatedStorage(ByVal T As Type, ByVal ID As Integer) As CachedItemWithID
        Dim ISF As IsolatedStorageFile = IsolatedStorageFile.GetMachineStoreForAssembly()
        Dim IsolatedStorageFileName As String = CreateIsolatedStorageFileName(T, ID)
        If ISF.FileExists(IsolatedStorageFileName) Then
            Using _file As New IsolatedStorageFileStream(IsolatedStorageFileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read, ISF)
                If _file.Length = 0 Then Return Nothing
                ' Binary XML with maximum quotas, matching the binary writer used by
                ' WriteToIsolatedStorage.
                Using Reader As System.Xml.XmlDictionaryReader = System.Xml.XmlDictionaryReader.CreateBinaryReader(_file, System.Xml.XmlDictionaryReaderQuotas.Max)
                    ' T is passed as a known type so that Item, which is declared as the
                    ' interface, can be rebuilt as its concrete type.
                    Dim SerializationHelper As New DataContractSerializer(GetType(CachedItemWithID), {T})
                    Try
                        Return SerializationHelper.ReadObject(Reader)
                    Catch ex As System.Runtime.Serialization.SerializationException
                        ' On a deserialization failure, the file is closed and then every
                        ' registered type's files are cleared, not just this one. The caller then
                        ' treats the item as absent.
                        _file.Close()
                        DeleteAllFilesFromIsolatedStorage()
                        Return Nothing
                    End Try
                End Using
            End Using
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' Reads a stored list only if the version marker for the running build exists. When the marker
    ''' is missing, every registered type's files are deleted, a new marker is written, and Nothing
    ''' is returned even though the file existed.
    ''' </summary>
    Private Function ReadListFromIsolatedStorage(ByVal T As Type, ByVal ID As Integer) As CachedListItemWithID
        Dim ISF As IsolatedStorageFile = IsolatedStorageFile.GetMachineStoreForAssembly()
        Dim IsolatedStorageFileName As String = CreateIsolatedStorageFileName(T, ID)
        If ISF.FileExists(IsolatedStorageFileName) Then
            If IsIsolatedStorageDataStillTheSameVersion() Then
                Using _file As New IsolatedStorageFileStream(IsolatedStorageFileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.Read, ISF)
                    ' An empty file counts as no stored list.
                    If _file.Length = 0 Then Return Nothing
                    Using Reader As System.Xml.XmlDictionaryReader = System.Xml.XmlDictionaryReader.CreateBinaryReader(_file, System.Xml.XmlDictionaryReaderQuotas.Max)
                        ' As with items, T is passed as a known type so the serializer can rebuild
                        ' the interface-typed items.
                        Dim SerializationHelper As New DataContractSerializer(GetType(CachedListItemWithID), {T})
                        Try
                            Return SerializationHelper.ReadObject(Reader)
                        Catch ex As System.Runtime.Serialization.SerializationException
                            _file.Close()
                            ' Clearing everything also removes the version marker, so the next
                            ' list read rebuilds the marker and finds no old files.
                            DeleteAllFilesFromIsolatedStorage()
                            Return Nothing
                        End Try
                    End Using
                End Using
            End If
        End If
        Return Nothing
    End Function

    ''' <summary>
    ''' FileMode.Create replaces any earlier file of the same name. On any failure, the partial file
    ''' is deleted where possible and the exception is rethrown, so Retrieve(Of T) fails with it.
    ''' </summary>
    Private Sub WriteToIsolatedStorage(ByVal T As Type, ByVal ID As Integer, ByVal _Item As CachedItemWithID)
        Dim StorageFileName As String = CreateIsolatedStorageFileName(T, ID)
        Dim isStorage As IsolatedStorageFile = IsolatedStorageFile.GetMachineStoreForAssembly()
        Try
            Using _file As New IsolatedStorageFileStream(StorageFileName, IO.FileMode.Create, IO.FileAccess.ReadWrite, IO.FileShare.ReadWrite, isStorage)
                Using Writer As System.Xml.XmlDictionaryWriter = System.Xml.XmlDictionaryWriter.CreateBinaryWriter(_file)
                    Dim SerializationHelper As New DataContractSerializer(GetType(CachedItemWithID), {T})
                    ' Writes the whole entry, including CacheTime, so an entry read back later
                    ' keeps its original age for the staleness check.
                    SerializationHelper.WriteObject(Writer, _Item)
                End Using
            End Using
        Catch IoEx As Exception
            DeleteFile(isStorage, StorageFileName)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Works like WriteToIsolatedStorage for list entries. A failed write also propagates out of
    ''' RetrieveList.
    ''' </summary>
    Private Sub WriteListToIsolatedStorage(ByVal T As Type, ByVal ID As Integer, ByVal _Item As CachedListItemWithID)
        Dim StorageFileName As String = CreateIsolatedStorageFileName(T, ID)
        Dim isStorage As IsolatedStorageFile = IsolatedStorageFile.GetMachineStoreForAssembly()
        Try
            Using _file As New IsolatedStorageFileStream(StorageFileName, IO.FileMode.Create, IO.FileAccess.ReadWrite, IO.FileShare.ReadWrite, isStorage)
                Using Writer As System.Xml.XmlDictionaryWriter = System.Xml.XmlDictionaryWriter.CreateBinaryWriter(_file)
                    Dim SerializationHelper As New DataContractSerializer(GetType(CachedListItemWithID), {T})
                    ' LastModifiedTime is written too, but ReadListFromIsolatedStorage recomputes
                    ' it from the items after reading.
                    SerializationHelper.WriteObject(Writer, _Item)
                End Using
            End Using
        Catch IoEx As Exception
            DeleteFile(isStorage, StorageFileName)
            Throw
        End Try
    End Sub

    ''' <summary>
    ''' Checks that the file exists first, then DeleteFile ignores any error from the delete itself.
    ''' </summary>
    Private Sub DeleteFromIsolatedStorage(ByVal T As Type, ByVal ID As Integer)
        Dim StorageFileName As String = CreateIsolatedStorageFileName(T, ID)
        Dim isStorage As IsolatedStorageFile = IsolatedStorageFile.GetMachineStoreForAssembly()
        ' check to see if file exists, and delete.
        If isStorage.FileExists(StorageFileName) Then
            DeleteFile(isStorage, StorageFileName)
        End If
    End Sub

    ''' <summary>
    ''' Any exception from the delete is ignored, so a file that is in use stays in the store until
    ''' a later delete succeeds.
    ''' </summary>
    Private Sub DeleteFile(ByVal isf As IsolatedStorageFile, ByVal filename As String)
        Try
            isf.DeleteFile(filename)
        Catch ex As Exception
            'file is in use.  it's okay.
        End Try
    End Sub


    ''' <summary>
    ''' Deletes files by name prefix for each type in the three registration dictionaries, then
    ''' removes the version marker files. Base types registered through AddCacheableBaseType are not
    ''' included.
    ''' </summary>
    Private Sub DeleteAllFilesFromIsolatedStorage()
        Dim ISF As IsolatedStorageFile = IsolatedStorageFile.GetMachineStoreForAssembly
        For Each Entry In m_CacheableListTypes
            ' The wildcard matches any file whose name starts with the type's short name followed
            ' by an ID.
            Dim FileSearchText As String = Entry.Key.Name & "*"
            Dim Files As String() = ISF.GetFileNames(FileSearchText)
            For Each _file As String In Files
                ' GetFileNames returns names relative to the store, so the names can be passed
                ' straight to FileExists and DeleteFile.
                If ISF.FileExists(_file) Then
                    DeleteFile(ISF, _file)
                End If
            Next
        Next
        For Each Entry In m_CacheableTypes
            Dim FileSearchText As String = Entry.Key.Name & "*"
            Dim Files As String() = ISF.GetFileNames(FileSearchText)
            For Each _file As String In Files
                If ISF.FileExists(_file) Then
                    DeleteFile(ISF, _file)
                End If
            Next
        Next

        For Each Entry In m_CacheableTypesWithIntegerKey
            Dim FileSearchText As String = Entry.Key.Name & "*"
            Dim Files As String() = ISF.GetFileNames(FileSearchText)
            For Each _file As String In Files
                If ISF.FileExists(_file) Then
                    DeleteFile(ISF, _file)
                End If
            Next
        Next

        'last one is version.
        Dim VersionFiles As String() = ISF.GetFileNames(c_VersionFileNamePrefix & "*")
        ' Removing the marker makes IsIsolatedStorageDataStillTheSameVersion clear the store and
        ' write a new marker on the next list read.
        For Each _file As String In VersionFiles
            If ISF.FileExists(_file) Then
                DeleteFile(ISF, _file)
            End If
        Next
    End Sub

    ''' <summary>
    ''' True when the marker for the running assembly's version exists. Otherwise every registered
    ''' type's stored files are deleted and a new marker is written, so the first list read after a
    ''' version change returns False and reads nothing.
    ''' </summary>
    Private Function IsIsolatedStorageDataStillTheSameVersion() As Boolean
        Dim ISF As IsolatedStorageFile = IsolatedStorageFile.GetMachineStoreForAssembly()
        Dim IsolatedStorageFileName As String = CreateVersionNumberFileName()
        If ISF.FileExists(IsolatedStorageFileName) Then
            Return True
        Else
            'delete everything
            DeleteAllFilesFromIsolatedStorage()
            'write out new version name.
            Using _file As New IsolatedStorageFileStream(IsolatedStorageFileName, IO.FileMode.Create, ISF)
                Using Writer As System.Xml.XmlDictionaryWriter = System.Xml.XmlDictionaryWriter.CreateBinaryWriter(_file)
                    ' The marker stores its own name as a serialized string, but only the file's
                    ' existence is ever checked.
                    Dim SerializationHelper As New DataContractSerializer(GetType(String))
                    SerializationHelper.WriteObject(Writer, IsolatedStorageFileName)
                End Using
            End Using
            Return False
        End If
    End Function

    ''' <summary>
    ''' Looks up a public property named IsCachable by reflection and converts its value with CType.
    ''' An object without that property counts as cachable, and Nothing counts as not cachable.
    ''' </summary>
    Private Function IsItemCachable(ByVal item As Object) As Boolean
        If item Is Nothing Then
            Return False
        End If
        Dim type As Type = item.GetType()
        Dim value As PropertyInfo = type.GetProperty("IsCachable")
        If value IsNot Nothing Then
            ' The property's value must convert to Boolean; CType throws on a value it cannot
            ' convert.
            Return CType(value.GetValue(item, Nothing), Boolean)
        Else
            Return True
        End If
    End Function

End Class
