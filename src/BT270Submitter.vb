' Data contract model on ModelBase that holds a required populated date and a processed date that
' may be Nothing; both are plain field-backed properties with no logic.
Imports System.Runtime.Serialization

<DataContract()>
Public Class BT270Submitter
    Inherits ModelBase

#Region " Properties "

    Private _PopulatedOn As Date
    Public Property PopulatedOn As Date
        Get
            Return _PopulatedOn
        End Get
        Set(value As Date)
            _PopulatedOn = value
        End Set
    End Property

    Private _ProcessedOn As Date?
    Public Property ProcessedOn As Date?
        Get
            Return _ProcessedOn
        End Get
        Set(value As Date?)
            _ProcessedOn = value
        End Set
    End Property

#End Region

End Class
