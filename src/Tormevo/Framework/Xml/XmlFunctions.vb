Namespace Global.Tormevo.Framework.Xml
    Public Module XmlFunctions
        ''' <summary>
        ''' The text loaded as an XmlDocument, or Nothing when it is not well-formed XML. DTDs are
        ''' not processed and no external resource is fetched.
        ''' </summary>
        Public Function XmlDOM(ByVal text As String) As System.Xml.XmlDocument
            Dim doc As New System.Xml.XmlDocument() With {.XmlResolver = Nothing}
            Try
                doc.LoadXml(text)
            Catch ex As System.Xml.XmlException
                Return Nothing
            End Try
            Return doc
        End Function
    End Module
End Namespace
