Namespace Global.Tormevo.Framework.Lookup
    ''' <summary>
    ''' Batch groups of the EBT batch files, numbered as Tormevo.Model.Lookup.BatchGroups (the
    ''' BatchGroup table).
    ''' </summary>
    Public Enum BatchGroupID
        FMNPVendorRecord = 69
    End Enum
End Namespace
