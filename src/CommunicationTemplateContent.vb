' Holds one language version of a template's content, keyed by template ID and language ID.
' CopyValuesTo transfers the ID, both keys and the content onto another instance.
Imports System.ComponentModel.DataAnnotations

<Serializable(), Runtime.Serialization.DataContract()>
Public Class CommunicationTemplateContent
	Inherits ModelBase


	<System.Runtime.Serialization.DataMember()>
	Public Property CommunicationTemplateID As Integer


	<System.Runtime.Serialization.DataMember()>
	Public Property lkLanguageReadID As Integer


	<System.Runtime.Serialization.DataMember()>
	Public Property Content As String

	Public Sub CopyValuesTo(ByRef Target As CommunicationTemplateContent)
		With Target
			.ID = Me.ID
			.CommunicationTemplateID = Me.CommunicationTemplateID
			.lkLanguageReadID = Me.lkLanguageReadID
			.Content = Me.Content
		End With
	End Sub
End Class
