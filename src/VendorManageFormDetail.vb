''' <summary>
''' Holds the instruction and attestation statement for one managed vendor form as a serializable
''' data contract, and saves itself through the vendor data service.
''' </summary>
<Runtime.Serialization.DataContract()> _
Public Class VendorManageFormDetail
    Inherits ModelBase

    ''' <summary>
    ''' Overrides ID with its own backing field, so the ID serialized and returned here is _ID
    ''' rather than any base storage.
    ''' </summary>
    <Runtime.Serialization.DataMember()> _
    Public Overrides Property ID() As Integer
        Get
            Return _ID
        End Get
        Set(ByVal value As Integer)
            _ID = value
        End Set
    End Property
    Private _ID As Integer

    <Runtime.Serialization.DataMember()> _
    Public Overridable Property VendorManageFormID As Integer
        Get
            Return _VendorManageFormID
        End Get
        Set(ByVal value As Integer)
            _VendorManageFormID = value
        End Set
    End Property
    Private _VendorManageFormID As Integer

    <Runtime.Serialization.DataMember()> _
    Public Overridable Property Instruction() As String
        Get
            Return _Instruction
        End Get
        Set(ByVal value As String)
            _Instruction = value
        End Set
    End Property
    Private _Instruction As String

    <Runtime.Serialization.DataMember()> _
    Public Overridable Property AttestationStatement() As String
        Get
            Return _AttestationStatement
        End Get
        Set(ByVal value As String)
            _AttestationStatement = value
        End Set
    End Property
    Private _AttestationStatement As String

    ''' <summary>
    ''' Returns the detail object the service gives back from insert or update; this call does not
    ''' change the fields of this instance itself.
    ''' </summary>
    Public Function Save() As VendorManageFormDetail
        Return DataServicesFactory.GetVendorDataservice().InsertOrUpdateManageVendorFormsDetail(Me)
    End Function
End Class
