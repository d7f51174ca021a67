Imports Tormevo.Framework.Attributes

''' <summary>
''' The kind of master calendar item a conflict description applies to.
''' </summary>
Public Enum ConflictType
    <StringEnumValue("Appointment")> Appointment = 1
    <StringEnumValue("Nutrition Education Class")> NutritionEducationClass = 2
    <StringEnumValue("Staff Event")> StaffEvent = 3
    <StringEnumValue("Asset")> Asset = 4
    <StringEnumValue("Clinic Hours")> ClinicHours = 5
    <StringEnumValue("Calendar Slot")> MasterCalendarSlot = 6
End Enum
