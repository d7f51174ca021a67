Imports System.Runtime.Serialization
''' <summary>
''' These are ids for the ProductTypeCategory table.
''' These ids must never change.
''' </summary>
<DataContract()>
Public Enum ProductTypes As Byte

    ''' <summary>
    ''' EnumMember values travel by name, so renaming a member breaks clients even if its number
    ''' stays.
    ''' </summary>
    <EnumMember()> SingleUserPump = 1
    <EnumMember()> SingleUserElectricPump = 2
    <EnumMember()> MultiUserPump = 3
    <EnumMember()> BreastPumpSupply = 4
    <EnumMember()> EBTCard = 5
    <EnumMember()> ManualFoodInstrument = 6
    <EnumMember()> IDCard = 7
    ''' <summary>
    ''' Several names differ from ProductTypeCategory, but every number matches it member for
    ''' member.
    ''' </summary>
    <EnumMember()> SpecialFormula = 8
    <EnumMember()> FoodInstrumentCheckStocks = 9
    <EnumMember()> Book = 10
    <EnumMember()> PhysicalActivityKit = 11
    <EnumMember()> FarmersMarketBooklets = 12
    <EnumMember()> SingleUseManualBreastPumps = 15

End Enum
