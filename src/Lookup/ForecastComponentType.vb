' Lookup entry whose shared SelectedForecastComponentTypeID holds one value shared by every
' instance and caller.
Imports System.Runtime.Serialization

Namespace Lookup
    <Serializable()> _
    <DataContract()> _
    Public Class ForecastComponentType
        Inherits LookupBase

#Region "Properties"


#End Region

        Public Shared Property SelectedForecastComponentTypeID As Integer

    End Class
End Namespace
