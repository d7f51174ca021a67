' Models a comparison operator with a display name, a symbol and an enum value derived from the
' name. Setting Name is the only way the enum changes, so OperatorNameEnum follows the last
' recognized name. The shared Operators list comes from the certification data service on its
' first read and is then reused.
Imports System.Runtime.Serialization

Namespace Lookup
<DataContract()>
<Serializable()> _
Partial Public Class [Operator]
    Inherits ModelBase

    Private m_Name As String
    Private m_Symbol As String
    Private m_OperatorNameEnum As OperatorName
    Private Shared m_Operators As IList(Of [Operator])

    Public Sub New()
    End Sub

    ''' <summary>
    ''' The comparisons Name selects. Values start at 1, so an operator whose Name matched none
    ''' keeps 0 and GetOperator finds no comparison for it.
    ''' </summary>
    Public Enum OperatorName
        LESS_THAN = 1
        LESS_THAN_OR_EQUAL = 2
        GREATER_THAN = 3
        GREATER_THAN_OR_EQUAL = 4
        EQUAL = 5
    End Enum

#Region "Properties"

    ''' <summary>
    ''' Name is a data member, so data-contract deserialization goes through this setter and
    ''' rebuilds the enum, which is not serialized itself.
    ''' </summary>
    <DataMember()> _
    Public Property Name() As String
        Get
            Return m_Name
        End Get
        Set(ByVal Value As String)
            m_Name = Value
            ' Matching is exact and case-sensitive: "Equals" maps to EQUAL, but "equals" or
            ' "Equal" matches no case and leaves the enum at its earlier value.
            Select Case m_Name
                Case "Less Than"
                    m_OperatorNameEnum = OperatorName.LESS_THAN
                Case "Less Than or Equal"
                    m_OperatorNameEnum = OperatorName.LESS_THAN_OR_EQUAL
                Case "Greater Than"
                    m_OperatorNameEnum = OperatorName.GREATER_THAN
                Case "Greater Than or Equal"
                    m_OperatorNameEnum = OperatorName.GREATER_THAN_OR_EQUAL
                Case "Equals"
                    m_OperatorNameEnum = OperatorName.EQUAL
            End Select
        End Set
    End Property

    <DataMember()> _
    Public Property Symbol() As String
        Get
            Return m_Symbol
        End Get
        Set(ByVal Value As String)
            m_Symbol = Value
        End Set
    End Property

    Public ReadOnly Property OperatorNameEnum As [Operator].OperatorName
        Get
            Return m_OperatorNameEnum
        End Get
    End Property

    Public Shared ReadOnly Property Operators() As IList(Of [Operator])
        Get
            ' If GetOperators returns Nothing, the cache stays empty, so the next read asks the
            ' data service again.
            If m_Operators Is Nothing Then
                Dim dataService As ICertificationDataService = DataServicesFactory.GetCertificationDataService()
                m_Operators = dataService.GetOperators()
            End If
            Return m_Operators
        End Get
    End Property

#End Region

End Class
End Namespace
