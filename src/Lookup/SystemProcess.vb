' Offers two shared lookups over the configured system-process list, keyed by the SystemProcesses
' enum: one returns the name, the other the whole entry.
Imports Tormevo.Framework.Classes.DataClasses

Namespace Lookup
    <Serializable()>
    Public Class SystemProcess
        Inherits LookupBase

        Public Shared Function GetName(ByVal systemProcessID As SystemProcesses) As String
            Return Configuration.Current.SystemProcesses.Where(Function(c As SystemProcess) c.ID = systemProcessID).Select(Function(c As SystemProcess) c.Name).FirstOrDefault
        End Function
        ''' <summary>
        ''' Like GetName, it returns Nothing when no entry matches, and the first entry when several
        ''' share the ID.
        ''' </summary>
        Public Shared Function GetByID(ByVal systemProcessID As SystemProcesses) As SystemProcess
            Return Configuration.Current.SystemProcesses.Where(Function(c As SystemProcess) c.ID = systemProcessID).Select(Function(c As SystemProcess) c).FirstOrDefault
        End Function

    End Class
End Namespace
