Imports Tormevo.Framework.Attributes
''' <summary>
''' These are ids for the ReceivingApplication table.
''' These ids must never change.
''' </summary>
Public Enum ReceivingApplication As Byte

    ''' <summary>
    ''' The display text keeps the hyphen that the member name swaps for an underscore.
    ''' </summary>
    <StringEnumValue("AL-IIS")> AL_IIS = 1
    <StringEnumValue("Referral")> Referral = 2
    <StringEnumValue("PHALCON")> PHALCON = 3

End Enum
