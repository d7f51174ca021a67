' Maps a formula supplier to an automated processing task. It offers a get-or-create helper and a
' lookup by task, and both filter the full mapping list that the vendor data service returns.
Imports System.Runtime.Serialization
Imports Tormevo.Utilities.Interfaces

Public Class FormulaSupplierToAutomatedProcess

    Inherits ModelBase

    <DataMember> Public Property AutomatedProcessingTaskID As Integer

    <DataMember> Public Property FormulaSupplierID As Integer

    ''' <summary>
    ''' Matches on the supplier only. If a mapping already exists for FormulaSupplierID, it is
    ''' returned unchanged even when its task differs: with supplier 5 already mapped to task 2, a
    ''' call with (5, 9) returns the task 2 mapping and saves nothing. Otherwise a new mapping is
    ''' built, saved and returned.
    ''' </summary>
    Public Shared Function InsertOrUpdateFormulaSupplierToAutomatedProcess(FormulaSupplierID As Integer,
                                                                           AutomatedProcessID As Integer) As FormulaSupplierToAutomatedProcess
        Dim suppXprocess = DataServicesFactory.GetVendorDataservice.GetFormulaSupplierToAutomatedProcess.Where(Function(suppXProc) suppXProc.FormulaSupplierID = FormulaSupplierID).FirstOrDefault
        If suppXprocess Is Nothing Then
            suppXprocess = New FormulaSupplierToAutomatedProcess With {.FormulaSupplierID = FormulaSupplierID,
                                                                         .AutomatedProcessingTaskID = AutomatedProcessID}
            DataServicesFactory.GetVendorDataservice.SaveFormulaSupplierToAutomatedProcess(suppXprocess)
        End If
        Return suppXprocess
    End Function

    ''' <summary>
    ''' Returns Nothing when no mapping has this task. If several mappings share it, only the first
    ''' in the service's order comes back.
    ''' </summary>
    Public Shared Function GetFirstByProcessID(autoProcessID As Integer) As FormulaSupplierToAutomatedProcess
        Return DataServicesFactory.GetVendorDataservice.GetFormulaSupplierToAutomatedProcess.Where(Function(row) row.AutomatedProcessingTaskID = autoProcessID).FirstOrDefault
    End Function

End Class
