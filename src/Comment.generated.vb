Imports System.Runtime.Serialization
Imports System.Windows.Documents
Imports System.Windows.Markup

<DataContract()> Public Class Comment
	Inherits ModelBase

#Region "Constructor(s)"
	''' <summary>
	''' Replaced with Sub New() so that compiled model version of Comment updates properly across solutions which make use of this code.
	''' </summary>
	Shared Sub New()
	End Sub
#End Region

#Region "Properties"

	''' <summary>
	''' Supports the hierachy/tree display of Comments
	''' </summary>
	<DataMember()>
	Public Overridable Property ParentCommentID As Integer?

	''' <summary>
	'''  The comment date.  Defaults to the datetime the comment object is created.
	''' </summary>
	<DataMember()>
	Public Overridable Property CommentDate As DateTime
		Get
			' The kind is forced to Local on every read and the ticks are not converted. For
			' example, a UTC 14:00 value comes back as 14:00 Local.
			Return DateTime.SpecifyKind(m_CommentDate, DateTimeKind.Local)
		End Get
		Set(value As DateTime)
			m_CommentDate = value
		End Set
	End Property
	Private m_CommentDate As DateTime

	'Property for the the Comment Middle Tier Object
	<DataMember()>
	Public Overridable Property Content As String
		Get
			Return m_Content
		End Get
		Set(value As String)
			m_Content = value
#If Not Silverlight Then
			' Each Content set recomputes PlainText and overwrites any value assigned to PlainText
			' directly. Under Silverlight PlainText is not recomputed.
			PlainText = GetPlainTextFromFlowDocument(m_Content)
#End If
		End Set
	End Property
	Private m_Content As String

	'Property for the the Comment Middle Tier Object
	<DataMember()>
	Public Overridable Property PlainText As String
		Get
			Return m_PlainText
		End Get
		Set(value As String)
			m_PlainText = value
		End Set
	End Property
	Private m_PlainText As String

	' Our CommentThread (if any)?
	<DataMember()>
	Public Overridable Property CommentThreadID As Integer

	'Change to the ObjectTrackingID object in .Net 'CommentTrackingID' as defined in model:Comment.
	<DataMember()>
	Public Overridable Property CommentTrackingID As String

	''' <summary>
	''' Empty input gives Nothing, and text without "&lt;Paragraph" is returned as-is. The parameter
	''' shadows the field, so the wrapping below changes only this local copy, never Content.
	''' </summary>
	Public Function GetPlainTextFromFlowDocument(m_Content As String) As String
		If String.IsNullOrEmpty(m_Content) Then
			Return Nothing
		ElseIf m_Content.Contains("<Paragraph") = False Then
			Return m_Content
		End If

		If m_Content.Contains("<FlowDocument") = False Then
			Dim doc As System.Xml.XmlDocument
			Dim paraDoc As System.Xml.XmlDocument

			doc = Tormevo.Framework.Xml.XmlDOM(m_flowDocumentNodeText)
			If m_Content.Contains("<Paragraph") = False Then
				paraDoc = Tormevo.Framework.Xml.XmlDOM(m_paragraphDocumentNodeText)
				paraDoc.FirstChild.InnerXml = m_Content

				doc.FirstChild.InnerXml = paraDoc.InnerXml
				m_Content = doc.InnerXml
			ElseIf m_Content.IndexOf("<Paragraph") = m_Content.LastIndexOf("<Paragraph") Then
				paraDoc = Tormevo.Framework.Xml.XmlDOM(m_Content)
				doc.FirstChild.InnerXml = paraDoc.InnerXml
				m_Content = doc.InnerXml
			Else
				doc.FirstChild.InnerXml = m_Content
				m_Content = doc.InnerXml
			End If
		End If

		Return GetTextFromFlowDocumentXaml(m_Content)
	End Function

	Private Shared Function GetTextFromFlowDocumentXaml(xaml As String) As String
		Dim text As New System.Text.StringBuilder()
		' DTDs are ignored and no resolver is set, so no external entities are fetched while
		' reading comment XAML.
		Dim settings As New System.Xml.XmlReaderSettings() With {.DtdProcessing = System.Xml.DtdProcessing.Ignore, .XmlResolver = Nothing}
		Using reader As System.Xml.XmlReader = System.Xml.XmlReader.Create(New IO.StringReader(xaml), settings)
			While reader.Read()
				Select Case reader.NodeType
					Case System.Xml.XmlNodeType.Text, System.Xml.XmlNodeType.CDATA, System.Xml.XmlNodeType.SignificantWhitespace
						text.Append(reader.Value)
					Case System.Xml.XmlNodeType.Element
						' Run text can appear as a Text attribute or as child text, and both are
						' collected. "<Paragraph>a</Paragraph><Paragraph>b</Paragraph>" yields "a"
						' CRLF "b" CRLF.
						If reader.LocalName = "Run" AndAlso reader.GetAttribute("Text") IsNot Nothing Then
							text.Append(reader.GetAttribute("Text"))
						ElseIf reader.LocalName = "LineBreak" Then
							text.Append(vbCrLf)
						ElseIf reader.LocalName = "Paragraph" AndAlso reader.IsEmptyElement Then
							text.Append(vbCrLf)
						End If
					Case System.Xml.XmlNodeType.EndElement
						If reader.LocalName = "Paragraph" Then text.Append(vbCrLf)
				End Select
			End While
		End Using
		Return text.ToString()
	End Function

	''' <summary>
	''' Strips the outer element and keeps its inner XML. If XmlDOM returns Nothing, Content is left
	''' unchanged.
	''' </summary>
	Public Sub SetContentWithoutFlowDocument()
		Dim paraDoc As System.Xml.XmlDocument

		paraDoc = Tormevo.Framework.Xml.XmlDOM(Content)
		If paraDoc IsNot Nothing Then
			Content = paraDoc.FirstChild.InnerXml
		End If
	End Sub

	Public Sub WrapContentWithFlowDocument()
		Dim doc As System.Xml.XmlDocument
		Dim paraDoc As System.Xml.XmlDocument

		' Content that is already wrapped is left alone. Content must not be Nothing here.
		If Content.Contains("<FlowDocument") Then
			Exit Sub
		End If

		doc = Tormevo.Framework.Xml.XmlDOM(m_flowDocumentNodeText)
		If Content.Contains("<Paragraph") = False Then
			paraDoc = Tormevo.Framework.Xml.XmlDOM(m_paragraphDocumentNodeText)
			' Plain text is escaped before insertion, so "a < b" becomes "a &lt; b".
			paraDoc.FirstChild.InnerXml = EncodeForXml(Content)
			doc.FirstChild.InnerXml = paraDoc.InnerXml
			Content = doc.InnerXml
		ElseIf m_Content.IndexOf("<Paragraph") = m_Content.LastIndexOf("<Paragraph") Then
			paraDoc = Tormevo.Framework.Xml.XmlDOM(Content)
			doc.FirstChild.InnerXml = paraDoc.InnerXml
			Content = doc.InnerXml
		Else
			doc.FirstChild.InnerXml = m_Content
			Content = doc.InnerXml
		End If
	End Sub

	''' <summary>
	''' Escapes through InnerText, then writes only the element's content, without the wrapper tag.
	''' </summary>
	Private Function EncodeForXml(ByVal data As String) As String
		' this function is probably simpler than it has to be, it's just meant to be robust
		Dim doc = New System.Xml.XmlDocument()
		Dim element As System.Xml.XmlNode = doc.AppendChild(doc.CreateElement("xml"))
		element.InnerText = data
		Dim sw = New IO.StringWriter()
		Dim xw = New System.Xml.XmlTextWriter(sw)
		element.WriteContentTo(xw)
		Return sw.ToString()
	End Function

	''' <summary>
	''' Both templates use the WPF presentation namespace, so wrapped content forms a FlowDocument
	''' with its paragraphs.
	''' </summary>
	Private Shared m_flowDocumentNodeText As String = "<FlowDocument PagePadding=""5,0,5,0"" AllowDrop=""True"" NumberSubstitution.CultureSource=""User"" xmlns=""http://schemas.microsoft.com/winfx/2006/xaml/presentation""></FlowDocument>"
	Private Shared m_paragraphDocumentNodeText As String = "<Paragraph xmlns=""http://schemas.microsoft.com/winfx/2006/xaml/presentation""></Paragraph>"
	<DataMember()>
	Public Overridable Property IsActive As Boolean
#End Region

End Class
