' Links a scanned document, which this class inherits from, to a state accounting expense report
' by that report's integer ID, which is a data member. The Dummy flag is a plain property and not
' a data member.
Imports System.Runtime.Serialization

Imports Tormevo.Framework.ExtensionMethods

<DataContract()>
Partial Public Class StateAccountingExpenseReportToScannedDocument
    Inherits ScannedDocument

    Private _StateAccountingExpenseReportID As Integer
    <DataMember()> Public Property StateAccountingExpenseReportID As Integer
        Get
            Return Me._StateAccountingExpenseReportID
        End Get
        Set(value As Integer)
            Me._StateAccountingExpenseReportID = value
        End Set
    End Property
    Private _Dummy As Boolean
    Public Property Dummy As Boolean
        Get
            Return Me._Dummy
        End Get
        Set(value As Boolean)
            Me._Dummy = value
        End Set
    End Property
End Class
