' Links an asset template ID to an asset ID for serialization. The navigation getters look up the
' objects by the stored IDs through AppointmentModule on every read.
Imports System.Runtime.Serialization

<DataContract()>
Public Class AssetTemplateAsset
    Inherits ModelBase

    Private m_AssetTemplateID As Integer
    Private m_AssetID As Integer
    Private m_AssetTemplate As AssetTemplate
    Private m_Asset As Asset

#Region "Simple Properties"

    <DataMember()>
    Public Property AssetTemplateID As Integer
        Get
            Return m_AssetTemplateID
        End Get
        Set(value As Integer)
            m_AssetTemplateID = value
        End Set
    End Property

    <DataMember()>
    Public Property AssetID As Integer
        Get
            Return m_AssetID
        End Get
        Set(value As Integer)
            m_AssetID = value
        End Set
    End Property

#End Region

#Region "Navigation Properties"

    Public Property AssetTemplate As AssetTemplate
        Get
            ' The value assigned through this setter is never returned by the getter. To change
            ' what this property yields, set AssetTemplateID.
            Return AppointmentModule.GetAssetTemplateByID(m_AssetTemplateID)
        End Get
        Set(value As AssetTemplate)
            m_AssetTemplate = value
        End Set
    End Property

    Public Property Asset As Asset
        Get
            ' Likewise looked up by m_AssetID on each read, so the result follows AssetID and not
            ' the assigned Asset.
            Return AppointmentModule.GetAssetByID(m_AssetID)
        End Get
        Set(value As Asset)
            m_Asset = value
        End Set
    End Property

#End Region

End Class
