' Extends LookupBase with one integer, AdjunctProgramID, stored in a private field and exposed
' through a pass-through property.
Imports System.Runtime.Serialization
Imports Tormevo.Model.Sort
Imports Tormevo.Framework.Classes.DataClasses

Namespace Lookup
    <Serializable()> Public Class AdjunctProof
        Inherits LookupBase

        Private _AdjunctProgramID As Integer
        ''' <summary>
        ''' The setter accepts any integer, including zero or negatives; nothing here checks it.
        ''' </summary>
        <DataMember()> Public Property AdjunctProgramID() As Integer
            Get
                Return _AdjunctProgramID
            End Get
            Set(ByVal value As Integer)
                _AdjunctProgramID = value
            End Set
        End Property

    End Class
End Namespace
