' Names a communication delivery method. CopyValuesTo copies ID and Name onto an existing
' instance, which must not be Nothing.
Imports System.Runtime.Serialization
<Serializable()>
<DataContract()>
Public Class ctCommunicationDeliveryMethod
    Inherits ModelBase

    Sub New()

    End Sub

    <DataMember()>
    Public Property Name As String

    Public Sub CopyValuesTo(ByRef Target As ctCommunicationDeliveryMethod)
        With Target
            .ID = Me.ID
            .Name = Me.Name
        End With

    End Sub

End Class
