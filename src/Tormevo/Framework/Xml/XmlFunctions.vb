Namespace Global.Tormevo.Framework.Xml
    Public Module XmlFunctions
        ''' <summary>
        ''' The text loaded as an XmlDocument.
        ''' </summary>
        Public Function XmlDOM(ByVal text As String) As System.Xml.XmlDocument
            Dim doc As New System.Xml.XmlDocument()
            doc.LoadXml(text)
            Return doc
        End Function
    End Module
End Namespace
