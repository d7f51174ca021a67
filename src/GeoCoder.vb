' Builds a geocoding request address from the GeoCoder_BaseAddress app setting, or from a built-in
' default when that setting is missing, and loads the XML reply. Any failure while loading or
' parsing returns Nothing instead of raising.
Imports System.Xml.Linq

Public Class GeoCoder
    Inherits ModelBase

#Region "Shared Methods"

    Public Shared Function GetGeocodeData(ByVal _Address As String) As XDocument
        Dim GeoUri As String = If(Global.System.Configuration.ConfigurationManager.AppSettings("GeoCoder_BaseAddress"), "http://maps.googleapis.com/") + "maps/api/geocode/xml?address=" + _Address + "&sensor=false"
        Try
            Dim oGeocodeResults As XDocument = XDocument.Load(GeoUri)
            Return oGeocodeResults
        Catch
            Return Nothing
        End Try
    End Function

#End Region ' Shared Methods

End Class
