' Lookup entry for sanction terms that adds a Days count. The setter does no validation, so zero
' or negative values are stored as given.
Imports System.Runtime.Serialization

Namespace Lookup
    <Serializable()>
    Public Class SanctionTerm
        Inherits LookupBase

#Region "   Properties  "

        <DataMember()>
        Public Property Days As Integer
            Get
                Return m_Days
            End Get
            Set(ByVal value As Integer)
                m_Days = value
            End Set
        End Property
        Private m_Days As Integer

#End Region
    End Class
End Namespace
