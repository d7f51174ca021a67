Imports Tormevo.Framework.Attributes
''' <summary>
''' Values are Byte-backed and explicit from 1 to 5, so zero names nothing.
''' </summary>
Public Enum PregnancyBirthResultEnum As Byte
    <StringEnumValue("Live Term Birth")> LiveTermBirth = 1
    <StringEnumValue("Fetal Death")> FetalDeath = 2
    <StringEnumValue("Miscarriage")> Miscarriage = 3
    <StringEnumValue("Neonatal Death")> NeonatalDeath = 4
    <StringEnumValue("Abortion")> Abortion = 5
End Enum
