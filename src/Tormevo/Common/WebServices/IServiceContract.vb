Namespace Global.Tormevo.Common.WebServices
    ''' <summary>
    ''' Marks a data-service contract. Every I*DataService inherits it; it declares no members of
    ''' its own.
    ''' </summary>
    Public Interface IServiceContract
    End Interface
End Namespace
