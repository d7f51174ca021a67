Namespace Global.Tormevo.Framework.Enumerations
    ''' <summary>
    ''' What a save did to a domain object, passed on so that cached lists can follow it.
    ''' </summary>
    Public Enum TormevoDomainActionEnum
        SaveAdd = 1
        SaveUpdate = 2
        Delete = 3
    End Enum
End Namespace
