' Lazily creates and caches one implementation per data service interface, where the concrete
' class is named in application settings and loaded from a separate assembly. Each Get accessor
' checks its module-level field and, on first use, calls GetService with a settings key.
' GetService reads the class name from that key and instantiates it from DataServiceAssembly,
' whose path comes from DataService_AssemblyPath as resolved by AppendExecutingAssemblyLocation. A
' failed creation is logged and leaves the field Nothing, so the next call tries again.
' ResetDataServiceConnections logs out the current user and clears every cached field so that
' later calls build fresh instances.
Imports Tormevo.Logging
Imports System.Reflection
Imports System.Configuration
Imports System.IO
Imports System.Runtime.CompilerServices


''' <summary>
''' Creates instances of data service interfaces.
''' </summary>

Public Module DataServicesFactory

    ' Assembly specified at DataService_AssemblyPath setting.
    Public ReadOnly Property DataServiceAssemblySettings() As String
        Get
            ' Read on every access rather than cached, so a change to the loaded configuration is
            ' seen on the next service creation.
            Dim value As String = ConfigurationManager.AppSettings("DataService_AssemblyPath")
            Return value
        End Get
    End Property
    Public ReadOnly Property DataServiceAssemblyLocation() As String
        Get
            ' For example, with a relative setting "Data\Svc.dll" and the executing assembly in
            ' "C:\App\bin", this yields "C:\App\bin\Data\Svc.dll".
            Dim value As String = AppendExecutingAssemblyLocation(DataServiceAssemblySettings)
            Return value
        End Get
    End Property
    Public ReadOnly Property DataServiceAssembly() As Assembly
        Get
            ' The path is resolved and loaded on each access, once per GetService call.
            Dim myAssembly As Assembly = Assembly.LoadFrom(DataServiceAssemblyLocation)
            If myAssembly Is Nothing Then
                Throw New Exception("Unable to load DataService assembly from " & DataServiceAssemblyLocation & ". Please check DataService_AssemblyPath setting")
            End If
            Return myAssembly
        End Get
    End Property

    ''' <summary>
    ''' Cache fields shared by the whole module; a field stays Nothing until its accessor first
    ''' succeeds and is set back to Nothing by ResetDataServiceConnections.
    ''' </summary>
    Private m_DocumentGenerationDataService As IDocumentGenerationDataService
    Private m_FamilyDataService As IFamilyDataService
    Private m_CommonDataService As ICommonDataService
    Private m_CertificationDataService As ICertificationDataService
    Private m_FoodDataService As IFoodDataService
    Private m_CarePlanDataService As ICarePlanDataService
    Private m_InventoryDataService As IInventoryDataService
    Private m_LoginDataService As ILoginDataService
    Private m_SecurityDataService As ISecurityDataService
    Private m_VendorDataService As IVendorDataService
    Private m_RedemptionDataService As IRedemptionDataService
    Private m_AppointmentDataservice As IAppointmentDataService
    Private m_FinanceDataservice As IFinanceDataService

    Public Function GetDocumentGenerationDataService() As IDocumentGenerationDataService
        If m_DocumentGenerationDataService Is Nothing Then
            ' Every accessor follows this pattern: the settings key must hold the type name that
            ' the data service assembly can create and that implements the requested interface.
            m_DocumentGenerationDataService = GetService(Of IDocumentGenerationDataService)("DocumentGenerationDataService_ClassName")
        End If

        Return m_DocumentGenerationDataService
    End Function

    Public Function GetVendorDataservice() As IVendorDataService
        If m_VendorDataService Is Nothing Then
            m_VendorDataService = GetService(Of IVendorDataService)("VendorDataService_ClassName")
        End If

        Return m_VendorDataService
    End Function

    Public Function GetFamilyDataservice() As IFamilyDataService
        If m_FamilyDataService Is Nothing Then
            m_FamilyDataService = GetService(Of IFamilyDataService)("FamilyDataService_ClassName")
        End If

        Return m_FamilyDataService
    End Function

    Public Function GetCommonDataservice() As ICommonDataService
        If m_CommonDataService Is Nothing Then
            m_CommonDataService = GetService(Of ICommonDataService)("CommonDataService_ClassName")
        End If

        Return m_CommonDataService
    End Function

    Public Function GetDataSyncDataservice() As IDataSyncDataService
        ' The field used here is declared further down the module, which the language allows.
        If m_DataSyncDataService Is Nothing Then
            m_DataSyncDataService = GetService(Of IDataSyncDataService)("DataSyncDataService_ClassName")
        End If

        Return m_DataSyncDataService
    End Function

    Public Function GetCertificationDataService() As ICertificationDataService
        If m_CertificationDataService Is Nothing Then
            m_CertificationDataService = GetService(Of ICertificationDataService)("CertificationDataService_ClassName")
        End If

        Return m_CertificationDataService
    End Function

    Public Function GetFoodDataService() As IFoodDataService
        If m_FoodDataService Is Nothing Then
            m_FoodDataService = GetService(Of IFoodDataService)("FoodDataService_ClassName")
        End If

        Return m_FoodDataService
    End Function

    Public Function GetCarePlanDataService() As ICarePlanDataService
        If m_CarePlanDataService Is Nothing Then
            m_CarePlanDataService = GetService(Of ICarePlanDataService)("CarePlanDataService_ClassName")
        End If

        Return m_CarePlanDataService
    End Function

    Public Function GetInventoryDataservice() As IInventoryDataService
        If m_InventoryDataService Is Nothing Then
            m_InventoryDataService = GetService(Of IInventoryDataService)("InventoryDataService_ClassName")
        End If

        Return m_InventoryDataService
    End Function

    Public Function GetLoginDataservice() As ILoginDataService
        ' This accessor alone logs an entry message on each call, whether or not the service is
        ' already cached.
        WriteLog(New LogMessage().WithMethodEntryText("Entry()", "GetLoginDataservice"))
        If m_LoginDataService Is Nothing Then
            m_LoginDataService = GetService(Of ILoginDataService)("LoginDataService_ClassName")
        End If

        Return m_LoginDataService
    End Function

    Public Function GetSecurityDataservice() As ISecurityDataService
        If m_SecurityDataService Is Nothing Then
            m_SecurityDataService = GetService(Of ISecurityDataService)("SecurityDataService_ClassName")
        End If

        Return m_SecurityDataService
    End Function

    Public Function GetRedemptionDataService() As IRedemptionDataService
        If m_RedemptionDataService Is Nothing Then
            m_RedemptionDataService = GetService(Of IRedemptionDataService)("RedemptionDataService_ClassName")
        End If

        Return m_RedemptionDataService
    End Function

    Public Function GetAppointmentDataService() As IAppointmentDataService
        If m_AppointmentDataservice Is Nothing Then
            m_AppointmentDataservice = GetService(Of IAppointmentDataService)("AppointmentDataService_ClassName")
        End If

        Return m_AppointmentDataservice
    End Function

    Public Function GetFinanceDataService() As IFinanceDataService
        If m_FinanceDataservice Is Nothing Then
            m_FinanceDataservice = GetService(Of IFinanceDataService)("FinanceDataService_ClassName")
        End If

        Return m_FinanceDataservice
    End Function

    Private m_FileService As ITormevoFileService
    Public Function GetFileService() As ITormevoFileService
        If m_FileService Is Nothing Then
            m_FileService = GetService(Of ITormevoFileService)("TormevoFileService_ClassName")
        End If

        Return m_FileService
    End Function

    Private m_DataSyncDataService As IDataSyncDataService

    Private m_VersioningDataService As IVersioningDataService
    Public Function GetVersioningDataservice() As IVersioningDataService
        If m_VersioningDataService Is Nothing Then
            m_VersioningDataService = GetService(Of IVersioningDataService)("VersioningDataService_ClassName")
        End If
        Return m_VersioningDataService
    End Function

    ''' <summary>
    ''' A new LoggerFactory is built on every call and the logger is resolved for this module's
    ''' type.
    ''' </summary>
    Private Sub WriteLog(ByVal LogMessage As LogMessage)
        Dim factory As ILoggerFactory
        factory = New LoggerFactory
        Dim logger As ILogger
        logger = factory.Resolve(GetType(DataServicesFactory))
        logger.Log(LogMessage)
    End Sub

    ''' <summary>
    ''' Returns Nothing instead of throwing when creation fails, so callers and the lazy accessors
    ''' must handle a Nothing result.
    ''' </summary>
    Public Function GetService(Of InterfaceType)(ByVal InterfaceInfo As String) As InterfaceType
        Dim Service As InterfaceType
        WriteLog(New LogMessage().WithMethodEntryText("Entry()", "GetService"))

        ' If the key is absent this is Nothing, CreateInstance then throws, and the exception is
        ' caught below.
        Dim ClassName As String = ConfigurationManager.AppSettings.Item(InterfaceInfo)

        Try
            Dim obj As Object
            ' CreateInstance returns Nothing when no type of that name exists, and CType passes
            ' Nothing through, so an unknown class name gives Nothing without reaching the Catch.
            obj = DataServiceAssembly.CreateInstance(ClassName)
            ' A created object that does not implement InterfaceType raises InvalidCastException
            ' here, which the Catch logs.
            Service = CType(obj, InterfaceType)
        Catch ex As Exception
            Dim message As String = String.Empty
            Dim inner As Exception = ex
            While inner IsNot Nothing
                message += inner.Message.ToString & vbCrLf
                inner = inner.InnerException
            End While
            ' Only the outer exception object is passed to the log.
            WriteLog(New LogMessage().WithAutoMethodName("GetService").WithException(ex))
        End Try

        ' Service keeps its default of Nothing on any failure path.
        Return Service
    End Function

    Public Function AppendExecutingAssemblyLocation(ByVal Location As String) As String
        ' Only the exact string "Y" selects absolute mode; "y", "Yes" or a missing setting all
        ' fall through to the relative branch.
        Dim isAbsolute As String = ConfigurationManager.AppSettings("DataService_AssemblyPath_IsAbsolute")
        If isAbsolute = "Y" Then
            ' A missing setting in absolute mode yields "", which LoadFrom will reject.
            Return If(Location, "")
        Else
            ' In relative mode a Nothing Location concatenates as empty, giving the directory with
            ' a trailing backslash.
            Return Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location) & "\" & Location
        End If
    End Function

    ''' <summary>
    ''' The logout runs before the caches are cleared, so it can still use the existing service
    ''' instances.
    ''' </summary>
    Public Sub ResetDataServiceConnections()
        If AppUser.LoggedInUser IsNot Nothing Then
            AppUser.LoggedInUser.LogOut()
        End If
        ' Every cached field is cleared, so each accessor re-reads configuration and creates a new
        ' instance on its next call.
        m_DocumentGenerationDataService = Nothing
        m_LoginDataService = Nothing
        m_FamilyDataService = Nothing
        m_CommonDataService = Nothing
        m_CertificationDataService = Nothing
        m_FoodDataService = Nothing
        m_CarePlanDataService = Nothing
        m_InventoryDataService = Nothing
        m_SecurityDataService = Nothing
        m_VendorDataService = Nothing
        m_RedemptionDataService = Nothing
        m_AppointmentDataservice = Nothing
        m_FinanceDataservice = Nothing
        m_FileService = Nothing
        m_DataSyncDataService = Nothing
        m_VersioningDataService = Nothing
    End Sub
End Module
