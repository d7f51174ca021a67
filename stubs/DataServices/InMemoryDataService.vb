' Stand-in for the data-service back end: the server behind the I*DataService contracts
' (src/I*DataService.vb) that DataServicesFactory loads from the DataService_AssemblyPath setting
' and creates by the <X>DataService_ClassName settings. The server and its database are not
' rebuilt: one in-memory store (DataStore.vb) answers every contract. Written from the callers in src/.
Imports System.Reflection
Imports System.Runtime.CompilerServices
Imports System.Runtime.Remoting
Imports System.Runtime.Remoting.Activation
Imports System.Runtime.Remoting.Messaging
Imports System.Runtime.Remoting.Proxies
Imports System.Runtime.Remoting.Services

Namespace DataServices

    ''' <summary>
    ''' The class that every &lt;X&gt;DataService_ClassName setting names. Creating it (as
    ''' Assembly.CreateInstance does) yields the proxy of InMemoryDataServiceProxyAttribute, one
    ''' object that casts to every I*DataService and hands each call to the shared store.
    ''' </summary>
    <InMemoryDataServiceProxy()>
    Public Class InMemoryDataService
        Inherits ContextBoundObject

        ''' <summary>
        ''' Keeps objects that no contract operation saves, such as the lookups behind
        ''' Configuration.Current. A ModelBase with ID 0 gets the next ID.
        ''' </summary>
        Public Shared Sub Keep(ParamArray items As Object())
            DataStore.KeepAll(items)
        End Sub
    End Class

    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class InMemoryDataServiceProxyAttribute
        Inherits ProxyAttribute

        Public Overrides Function CreateInstance(serverType As Type) As MarshalByRefObject
            Return DirectCast(New InMemoryDataServiceProxy(serverType).GetTransparentProxy(), MarshalByRefObject)
        End Function
    End Class

    ''' <summary>
    ''' Says yes to a cast to any interface, so the one object serves every contract, and answers
    ''' each call from the store by the method's name, parameters and return type.
    ''' </summary>
    Friend NotInheritable Class InMemoryDataServiceProxy
        Inherits RealProxy
        Implements IRemotingTypeInfo

        Private m_TypeName As String

        Public Sub New(serverType As Type)
            MyBase.New(serverType)
            m_TypeName = serverType.AssemblyQualifiedName
        End Sub

        Public Property TypeName As String Implements IRemotingTypeInfo.TypeName
            Get
                Return m_TypeName
            End Get
            Set(value As String)
                m_TypeName = value
            End Set
        End Property

        Public Function CanCastTo(fromType As Type, o As Object) As Boolean Implements IRemotingTypeInfo.CanCastTo
            Return fromType.IsInterface OrElse fromType.IsAssignableFrom(GetProxiedType())
        End Function

        Public Overrides Function Invoke(msg As IMessage) As IMessage
            Dim construction = TryCast(msg, IConstructionCallMessage)
            If construction IsNot Nothing Then
                Return EnterpriseServicesHelper.CreateConstructionReturnMessage(construction, DirectCast(GetTransparentProxy(), MarshalByRefObject))
            End If

            Dim methodCall = DirectCast(msg, IMethodCallMessage)
            Dim args As Object() = methodCall.Args
            Dim result As Object = Nothing
            Try
                Dim method = TryCast(methodCall.MethodBase, MethodInfo)
                If method Is Nothing Then
                    ' the constructor, run through the proxy: nothing to set up
                ElseIf method.DeclaringType Is GetType(Object) Then
                    Select Case method.Name
                        Case "Equals" : result = args(0) Is GetTransparentProxy()
                        Case "GetHashCode" : result = RuntimeHelpers.GetHashCode(Me)
                        Case Else : result = GetProxiedType().FullName
                    End Select
                Else
                    result = DataStore.Answer(method, args)
                End If
            Catch ex As Exception
                Return New ReturnMessage(ex, methodCall)
            End Try
            Return New ReturnMessage(result, args, args.Length, methodCall.LogicalCallContext, methodCall)
        End Function
    End Class

End Namespace
