' Lists the kinds of scanned documents as a data-contract byte enum, with each member marked for
' serialization and paired with a text label through StringEnumValue.
Imports System.Runtime.Serialization
Imports Tormevo.Framework.Attributes
<DataContract>
Public Enum ScannedDocumentType As Byte

    ''' <summary>
    ''' No member has an explicit value, so values run from 0 here to 10 for Medical_Document, and
    ''' an inserted member shifts every later byte value.
    ''' </summary>
    <EnumMember>
    <StringEnumValue("Height/Weight Document")>
    Anthropometric_Contact

    <EnumMember>
    <StringEnumValue("Bloodwork Document")>
    Bloodwork_Contact

    <EnumMember>
    <StringEnumValue("Health Document")>
    ChildHealth

    <EnumMember>
    <StringEnumValue("Dietary Document")>
    Dietary_Contact

    <EnumMember>
    <StringEnumValue("Immunization Document")>
    Immunization_Contact

    <EnumMember>
    <StringEnumValue("Income Document")>
    Income_Contact

    <EnumMember>
    <StringEnumValue("Lead Test Document")>
    Leadtest_Contact

    ''' <summary>
    ''' Shares the label "Health Document" with ChildHealth, so the label alone cannot tell these
    ''' two apart.
    ''' </summary>
    <EnumMember>
    <StringEnumValue("Health Document")>
    Pregnancy

    <EnumMember>
    <StringEnumValue("Risk Document")>
    Risk_Contact

    <EnumMember>
    <StringEnumValue("Eco-Social Document")>
    Social_Contact

    <EnumMember>
    <StringEnumValue("Medical Document")>
    Medical_Document
End Enum
