''' <summary>
''' Lookup record with a description and active flag, linked to many TelehealthAnthroLab records;
''' the constructor starts that collection as an empty set.
''' </summary>
Public Class ctAnthroLabDataSource
    Inherits ModelBase

    Public Sub New()
        TelehealthAnthroLabs = New HashSet(Of TelehealthAnthroLab)
    End Sub

    Public Property Description As String

    Public Property IsActive As Boolean


    Public Overridable Property TelehealthAnthroLabs As ICollection(Of TelehealthAnthroLab)


End Class
