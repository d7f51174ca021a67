Imports Tormevo.Utilities.Functions
Imports System.Runtime.Serialization

<DataContract()> _
Partial Public Class AccountingTransaction

#Region "Properties"
    ''' <summary>
    ''' ie DT00
    ''' </summary>
    <DataMember()>
    Public Property TransactionType As String
    ''' <summary>
    ''' These base members are inherited by both subclasses below. Those subclasses are nested in
    ''' this class and are named through it, as in AccountingTransaction.AccountingTransactionVA.
    ''' </summary>
    <DataMember()>
    Public Property Fund As String
    <DataMember()>
    Public Property RelatedDoc As String
    <DataMember()>
    Public Property TransactionAmount As Decimal
    <DataMember()>
    Public Property Note As String
#End Region
#Region "Subclasses"

    ''' <summary>
    ''' Allocation subclass of Accounting Transaction
    ''' </summary>
    ''' <remarks></remarks>
    <DataContract()> _
    Partial Public Class AccountingTransactionAl
        Inherits AccountingTransaction

#Region "Constructors"
#End Region
#Region "Properties"
        ''' <summary>
        ''' AL. must be an 12 character fiscal year. 
        ''' <example>
        ''' '201602900001
        ''' </example>
        ''' </summary>
        ''' <remarks></remarks>
        <DataMember()>
        Public Property DocID As String
        ''' <summary>
        ''' The brackets only escape the name in code; the data member is still called Grant.
        ''' </summary>
        <DataMember()>
        Public Property [Grant] As Int32
        ''' <summary>
        ''' year and month first four digits year, last two digits month.
        ''' <example>201711 '//Oct 2017</example>
        ''' </summary>
        ''' <remarks></remarks>
        <DataMember()>
        Public Property PostingMonth As Int32
        ''' <summary>
        ''' Our unique identifier for the state projects.
        ''' </summary>
        ''' <remarks></remarks>
        <DataMember()>
        Public Property StateOrganization As Int32
        ''' <summary>
        ''' smallest subdivision of our state project entity
        ''' </summary>
        ''' <remarks></remarks>
        <DataMember()>
        Public Property Organization As Int32
        <DataMember()>
        Public Property ObjectClass As Int32
        ''' <summary>
        ''' The actual datetime of when the OBLIGATION data was posted.
        ''' </summary>
        ''' <remarks></remarks>
        <DataMember()>
        Public Property PostingDateTime As Date
#End Region
    End Class

    ''' <summary>
    ''' Voucher subclass of AccountingTransaction
    ''' </summary>
    ''' <remarks></remarks>
    <DataContract()> _
    Partial Public Class AccountingTransactionVA
        Inherits AccountingTransaction

#Region "Constructors"
#End Region
#Region "Properties"

        ''' <summary>
        ''' Identifiers in the voucher subclass are strings, so leading zeros and non-digit codes
        ''' survive, unlike the Int32 fields of the allocation subclass.
        ''' </summary>
        <DataMember()>
        Public Property TransactionID As String
        <DataMember()> _
        Public Property Program As String
        <DataMember()> _
        Public Property CostCode As String
        <DataMember()> _
        Public Property Project As String
        ''' <summary>
        ''' String. must make available for evaluation to the central controller in order to determine compliance with ASAP reporting requirements
        ''' </summary>
        ''' <remarks></remarks>
        <DataMember()> _
        Public Property [_Object] As String
        ''' <summary>
        ''' Both dates are Date values, and an unset one is sent as Date.MinValue.
        ''' </summary>
        <DataMember()> _
        Public Property TransmittedDate As Date
        <DataMember()> _
        Public Property SubmittedDateTime As Date
#End Region
    End Class
#End Region
End Class
