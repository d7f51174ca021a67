Namespace DataContainers

    ''' <summary>
    ''' Holds a whole set of records that is worked on together, such as the risk analyses of all
    ''' vendors in one run.
    ''' </summary>
    Public Class BulkCollection(Of T)
        Inherits System.Collections.ObjectModel.Collection(Of T)
    End Class

End Namespace
