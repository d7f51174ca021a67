' Gives states their standard FIPS numbers and lists state accounting error codes, with display
' text in Description attributes.
Imports System.ComponentModel
#Region "State FIPS Codes"

Public Enum StateFIPSCodeEnum
    Alabama = 1
    California = 6
    Illinois = 17
    NorthCarolina = 37
    Oregon = 41
    RhoseIsland = 44
    Tennessee = 47
    Virginia = 51
    WestVirginia = 54
    Washington = 53
End Enum

#End Region

#Region "State Accounting Code"

''' <summary>
''' These members have no explicit values, so RE1 is 0 and RE2 is 1.
''' </summary>
Public Enum StateAccountingErrorCodesEnum
    <Description("Duplicate Transmission ID")> RE1
    <Description("No Data Values")> RE2
End Enum

#End Region
