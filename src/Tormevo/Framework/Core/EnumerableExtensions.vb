Imports System.Runtime.CompilerServices

Namespace Global.Tormevo.Framework.Core
    ''' <summary>
    ''' Sequence helpers of the framework's core.
    ''' </summary>
    Public Module EnumerableExtensions

        ''' <summary>
        ''' Runs the action on each item in turn, as List(Of T).ForEach does for a list.
        ''' </summary>
        <Extension()>
        Public Sub ForEach(Of T)(ByVal items As IEnumerable(Of T), ByVal action As Action(Of T))
            For Each item In items
                action(item)
            Next
        End Sub

    End Module
End Namespace
