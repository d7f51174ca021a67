Imports System.Runtime.Serialization
''' <summary>
''' Nothing here limits Result to 0 or 1. Any byte value from 0 to 255 is carried through unchanged.
''' </summary>
<DataContract>
Public Class AdjunctProgramVerificationResponse
    ''' <summary>
    ''' Gets or sets the result of a verification for an adjunct program.
    ''' </summary>
    ''' <value>
    ''' 1 if the person should receive a WIC voucher for the adjunct program, 0 if not.
    ''' </value>
    <DataMember>
    Public Property Result As Byte

    ''' <summary>
    ''' Gets or sets a description of the program.
    ''' </summary>
    ''' <value>
    ''' A string containing a description of the program.
    ''' </value>
    <DataMember>
    Public Property Description As String

End Class
