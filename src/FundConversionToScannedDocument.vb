' Links a scanned document to a fund conversion; only FundConversionID is in the data contract,
' and the FundConversion property just holds whatever object was assigned, never loading it.
Imports System.Runtime.Serialization

<DataContract()> _
Public Class FundConversionToScannedDocument
    Inherits ScannedDocument


    <DataMember> _
    Public Property FundConversionID() As Integer
    Private m_FundConversion As FundConversion


    ''' <summary>
    ''' Gets the associated FundConversion
    ''' </summary>
    Public Property FundConversion() As FundConversion

        Get
            Return m_FundConversion
        End Get
        Set(ByVal Value As FundConversion)
            m_FundConversion = Value
        End Set
    End Property

End Class
