''' <summary>
''' Enum based on Tormevo.Indirect.AssessmentSetId data
''' IN flow on demand, it's simpler to create enum and map it to the type in the DB
''' </summary>
Public Enum WICElement
    ''' <summary>
    ''' Each value is a stored AssessmentSetId key, so the numbers must not change.
    ''' </summary>
    Woman_Date_of_Birth_P = 1
    Child_Date_of_Birth = 2
    Infant_Date_of_Birth = 3
    Family_Size = 4
    Fetus_Count = 5
    Number_of_Previous_Pregnancies = 6
    Gravida = 7
    Para = 8
    Birth_Weight_Metric = 9
    Birth_Length_Metric = 10
    Weeks_Gestation = 11
    Hospital_Discharge_Weight_Metric = 12
    Head_Circumference_Metric = 13
    Woman_Weight_Metric = 14
    Woman_Height_Metric = 15
    Child_Weight_Metric = 16
    Child_Height_Metric = 17
    Infant_Weight_Metric = 18
    Infant_Length_Metric = 19
    Birth_Hemoglobin = 20
    Birth_Hematocrit = 21
    Infant_Hemoglobin = 22
    Infant_Hematocrit = 23
    Child_Hemoglobin = 24
    Child_Hematocrit = 25
    Woman_Hemoglobin = 26
    Woman_Hematocrit = 27
    Lead_W = 28
    Lead_C = 29
    Lead_I = 30
    ''' <summary>
    ''' The standard-unit members 31 to 40 follow the same order as the metric ones (9, 10, 12
    ''' to 19), for example Birth_Weight_Metric 9 and Birth_Weight_Standard 31. They are not a
    ''' fixed offset apart, because 11 has no standard counterpart.
    ''' </summary>
    Birth_Weight_Standard = 31
    Birth_Length_Standard = 32
    Hospital_Discharge_Weight_Standard = 33
    Head_Circumference_Standard = 34
    Woman_Weight_Standard = 35
    Woman_Height_Standard = 36
    Child_Weight_Standard = 37
    Child_Height_Standard = 38
    Infant_Weight_Standard = 39
    Infant_Length_Standard = 40
End Enum
