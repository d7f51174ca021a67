Namespace Global.Tormevo.Logging
    ''' <summary>
    ''' The application module a log entry belongs to, stored as the log's NavModuleID. None (0)
    ''' is the module of an entry that has none. IDs 1 to 7 are the ctNavModule rows that
    ''' Enums.ReportCategoryToNavModule names; Batch follows them.
    ''' </summary>
    Public Enum NavModules
        None = 0
        Batch = 8
    End Enum
End Namespace
