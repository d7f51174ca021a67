' NTE algorithm entry with a display order, a name and a factor label; it inherits ModelBase.
' GetAllNTEAlgorithms copies the configured algorithms and narrows them to a fixed set of IDs.
Imports System.Runtime.Serialization

Namespace Lookup
    <Serializable()>
    <DataContract()>
    Public Class NTEAlgorithm
        Inherits ModelBase

#Region "Properties"
        <DataMember()>
        Public Property DisplayOrder As Integer
            Get
                Return Me._DisplayOrder
            End Get
            Set(value As Integer)
                _DisplayOrder = value
            End Set
        End Property
        Private _DisplayOrder As Integer

        <DataMember()>
        Public Property Name As String
            Get
                Return Me._Name
            End Get
            Set(value As String)
                _Name = value
            End Set
        End Property
        Private _Name As String

        <DataMember()>
        Public Property AlgorithmFactorLabel As String
            Get
                Return Me._AlgorithmFactorLabel
            End Get
            Set(value As String)
                _AlgorithmFactorLabel = value
            End Set
        End Property
        Private _AlgorithmFactorLabel As String
#End Region

#Region "Methods"

        Public Shared Function GetAllNTEAlgorithms() As List(Of NTEAlgorithm)
            ' ToList builds a new list, so the filtering below does not change
            ' Configuration.Current.NTEAlgorithms.
            Dim algorithmList = Configuration.Current.NTEAlgorithms.ToList()
            ' The filter runs only when the list has items; an empty list is returned as it is.
            If algorithmList.Any() Then
                Dim enableDeleteList As New List(Of Integer)({1, 3})
                ' Keeps entries whose ID is 1 or 3, in their original order. Example: IDs {1, 2,
                ' 3, 4} give {1, 3}.
                algorithmList = algorithmList.Where(Function(x) enableDeleteList.Contains(x.ID)).ToList()
            End If
            Return algorithmList
        End Function


#End Region

    End Class
End Namespace
