' Links a scanned document to a state accounting year-end conversion; only
' StateAccountingYearEndConversionID is in the data contract, and the object property only holds
' what was assigned, never loading it.
Imports System.Runtime.Serialization

<DataContract()> _
Public Class YearEndConversionToScannedDocument
    Inherits ScannedDocument


    <DataMember> _
    Public Property StateAccountingYearEndConversionID() As Integer
    Private m_StateAccountingYearEndConversion As StateAccountingYearEndConversion


    ''' <summary>
    ''' Gets the associated StateAccountingYearEndConversion
    ''' </summary>
    Public Property StateAccountingYearEndConversion() As StateAccountingYearEndConversion

        Get
            Return m_StateAccountingYearEndConversion
        End Get
        Set(ByVal Value As StateAccountingYearEndConversion)
            m_StateAccountingYearEndConversion = Value
        End Set
    End Property

End Class
