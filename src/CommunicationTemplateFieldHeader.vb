' Names one template field header. CopyValuesTo transfers its ID and name onto another instance.
Imports System.ComponentModel.DataAnnotations

<Serializable(), Runtime.Serialization.DataContract()>
Public Class CommunicationTemplateFieldHeader
	Inherits ModelBase


	<System.Runtime.Serialization.DataMember()>
	Public Property Name As String

	Public Sub CopyValuesTo(ByRef Target As CommunicationTemplateFieldHeader)
		With Target
			.ID = Me.ID
			.Name = Me.Name
		End With
	End Sub
End Class
