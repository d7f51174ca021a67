Imports System.Runtime.Serialization

Namespace Global.Tormevo.Framework.Network
    ''' <summary>
    ''' A mail message in a form that can travel to the data service, which sends it
    ''' (ICommonDataService.SendMail). The library only passes it on, so it declares no fields of
    ''' its own here.
    ''' </summary>
    <DataContract>
    Public Class SerializeableMailMessage
    End Class
End Namespace
