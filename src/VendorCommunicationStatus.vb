' Explicitly numbered outcomes of a vendor communication, from 0 for Unknown through 5, each with
' a StringEnumValue label; mail failures and email failures are separate members.
Imports Tormevo.Framework.Attributes
#Region "Vendor Communcation Status Types"

Public Enum VendorCommunicationStatus
    <StringEnumValue("Unknown")>
    Unknown = 0
    <StringEnumValue("Sent")>
    Sent = 1
    <StringEnumValue("Mail Undeliverable")>
    MailUndeliverable = 2
    <StringEnumValue("Mail Refused")>
    MailRefused = 3
    <StringEnumValue("Email Undelivered")>
    EmailUndelivered = 4
    <StringEnumValue("Email Wrong Address")>
    EmailWrongAddress = 5
End Enum

#End Region
