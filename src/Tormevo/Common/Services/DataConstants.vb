Namespace Global.Tormevo.Common.Services
    ''' <summary>
    ''' Numbers the EBT batch processors log. Groups follow Tormevo.Model.Lookup.BatchGroups,
    ''' process types Lookup.BatchProcessEnum and errors Lookup.BatchProcessErrorEnum.
    ''' </summary>
    Public Class DataConstants

        Public Enum BatchGroup
            WIC_Vendor_Operational_Activation = 29
        End Enum

        Public Class EBTBatchFile
            Public Enum BatchGroup
                Request_ACH_Payment = 27
            End Enum
        End Class

        ''' <summary>
        ''' The first step of each process; the processors log their later steps under the next
        ''' number.
        ''' </summary>
        Public Enum BatchProcessType
            WIC_Vendor_Operational_Activation = 59
            Request_ACH_Payment_Process = 72
        End Enum

        Public Enum EBTBatchFileError
            Processing_Error = 4
            Database_Error = 6
            No_Data_To_Process = 7
            Input_File_Error = 13
        End Enum

        Public Enum EBTBatchFileGenericError
            Unexpected_Error = 1
        End Enum

    End Class
End Namespace
