''' <summary>
''' Holds one related entity's name, identifier, address and contact details, attached to a BT271EB
''' row through the nullable BT271EBID and its matching reference.
''' </summary>
Public Class BT271Related

    Public Property BT271RelatedID() As Integer
    Public Property BT271EBID() As System.Nullable(Of Integer)
    Public Property EntityCode() As String
    Public Property TypeQualifier() As String
    Public Property LastOrgName() As String
    Public Property FirstName() As String
    ''' <summary>
    ''' Each qualifier is stored beside the value it describes, as CommNumQualifier is beside
    ''' CommNum.
    ''' </summary>
    Public Property EntityIDQualifier() As String
    Public Property EntityID() As String
    Public Property Address1() As String
    Public Property Address2() As String
    Public Property City() As String
    Public Property State() As String
    Public Property Zip() As String
    Public Property ContactCode() As String
    Public Property ContactName() As String
    Public Property CommNumQualifier() As String
    Public Property CommNum() As String
    Public Property Mod_DateTime() As Date

    ''' <summary>
    ''' Only a single reference back to the EB row is kept, and no collection points outward from
    ''' this class.
    ''' </summary>
    Public Overridable Property BT271EB() As BT271EB

End Class
