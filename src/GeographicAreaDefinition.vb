''' <summary>
''' Maps one geographic area to a county or a zip code, keeping the ZipCode object and ZipCodeID
''' consistent in both directions. Assigning a ZipCode copies its ID into ZipCodeID, and assigning
''' Nothing clears ZipCodeID. Assigning a ZipCodeID that differs from the loaded ZipCode's ID drops
''' that ZipCode. The _settingFK flag marks that last case so FixupZipCode does not null the key
''' being set: with ZipCode.ID 3, setting ZipCodeID to 5 clears ZipCode and leaves ZipCodeID at 5.
''' Shared methods load all definitions or save a list through the vendor data service.
''' </summary>
Public Class GeographicAreaDefinition
    Inherits ModelBase

    Public Overridable Property GeographicAreaID As Integer
    Public Overridable Property CountyID As Integer?
    Private _settingFK As Boolean = False
    Public Overridable Property ZipCodeID As Integer?
        Get
            Return m_ZipCodeID
        End Get
        Set
            Try
                _settingFK = True

                If Not Equals(m_ZipCodeID, value) Then
                    If ZipCode IsNot Nothing AndAlso Not Equals(ZipCode.ID, value) Then
                        ZipCode = Nothing
                    End If
                    m_ZipCodeID = value
                End If
            Finally
                _settingFK = False
            End Try
        End Set
    End Property
    Private m_ZipCodeID As Integer?
    Private m_ZipCode As ZipCode
    Public Overridable Property ZipCode() As ZipCode
        Get
            Return m_ZipCode
        End Get
        Set
            If Not ReferenceEquals(m_ZipCode, value) Then
                Dim previousValue As ZipCode = m_ZipCode
                m_ZipCode = value
                FixupZipCode(previousValue)
            End If
        End Set
    End Property
    Private Sub FixupZipCode(previousValue As ZipCode)
        If ZipCode IsNot Nothing Then
            If Not Equals(ZipCodeID, ZipCode.ID) Then
                ZipCodeID = ZipCode.ID
            End If

        ElseIf Not _settingFK Then
            ZipCodeID = Nothing
        End If
    End Sub

    Public Shared Function InsertOrUpdateGeographicAreaDefinition(GeographicAreaDefinition As List(Of GeographicAreaDefinition)) As List(Of GeographicAreaDefinition)

        Return DataServicesFactory.GetVendorDataservice().InsertOrUpdateGeographicAreaDefinition(GeographicAreaDefinition)

    End Function
    Public Shared Function GetAllGeographicAreaDefinition() As List(Of GeographicAreaDefinition)

        Return DataServicesFactory.GetVendorDataservice().GetAllGeographicAreaDefinition()

    End Function

End Class
