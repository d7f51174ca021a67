Imports System.Xml.Linq

Public Class GeoCoder
    Inherits ModelBase

#Region "Shared Methods"

    ''' <summary>The geocoding service's XML address; a setting, so another service can stand in.</summary>
    Public Shared Property BaseAddress As String = "http://maps.googleapis.com/maps/api/geocode/xml"

    Public Shared Function GetGeocodeData(ByVal _Address As String) As XDocument
        Dim GeoUri As String = BaseAddress + "?address=" + _Address + "&sensor=false"
        ' Any load or parse failure returns Nothing rather than throwing, so callers must test for
        ' Nothing.
        Try
            Dim oGeocodeResults As XDocument = XDocument.Load(GeoUri)
            Return oGeocodeResults
        Catch
            Return Nothing
        End Try
    End Function

#End Region ' Shared Methods

End Class
