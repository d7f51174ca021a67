' NTE data input entry with a display order and a name; it inherits ModelBase. GetAllNTEDataInputs
' returns the configured inputs, filtered by name.
Imports System.Runtime.Serialization

Namespace Lookup
    <Serializable()>
    <DataContract()>
    Public Class NTEDataInput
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
#End Region

#Region "Methods"

        Public Shared Function GetAllNTEDataInputs() As List(Of NTEDataInput)
            Dim fromInputList = Configuration.Current.NTEDataInputs.ToList()

            ' Keeps only inputs whose Name equals "Actual Redemption". Under VB's default Option
            ' Compare Binary, that match is case-sensitive. An empty list comes back when nothing
            ' matches.
            Return fromInputList.Where(Function(x) x.Name = "Actual Redemption").ToList()
        End Function


#End Region

    End Class
End Namespace
