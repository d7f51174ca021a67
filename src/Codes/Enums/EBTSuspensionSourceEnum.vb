Namespace Codes.Enums
    ''' <summary>
    ''' Deactivation reason IDs under which an EBT card is put on hold rather than closed.
    ''' </summary>
    Public Enum EBTSuspensionSourceEnum
        CardBlocked = 1
        CardBlocked_Review = 2
    End Enum
End Namespace
