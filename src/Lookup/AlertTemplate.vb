' Extends LookupBase with two strings, Title and Text, each a pass-through property over a private
' field.
Imports Tormevo.Framework.Classes.DataClasses

Namespace Lookup
    <Serializable()>
    Public Class AlertTemplate
        Inherits LookupBase

        ''' <summary>
        ''' Both fields stay Nothing until set, and neither property carries a DataMember attribute.
        ''' </summary>
        Private _Title As String
        Private _Text As String

        Public Property Title() As String
            Get
                Return _Title
            End Get

            Set(ByVal value As String)
                _Title = value
            End Set
        End Property

        Public Property Text() As String
            Get
                Return _Text
            End Get

            Set(ByVal value As String)
                _Text = value
            End Set
        End Property

    End Class

End Namespace
