' Question formats numbered 1 to 7. Each display string turns the underscores into spaces or
' slashes; for example, True_False_Unknown shows as "True/False/Unknown".
Imports Tormevo.Framework.Attributes
Public Enum QuestionTypeEnum
    <StringEnumValue("Multiple Choice")> Multiple_Choice = 1
    <StringEnumValue("Yes/No")> Yes_No = 2
    <StringEnumValue("True/False")> True_False = 3
    <StringEnumValue("True/False/Unknown")> True_False_Unknown = 4
    <StringEnumValue("Multiple Select")> Multiple_Select = 5
    <StringEnumValue("FreeForm Text")> FreeForm_Text = 6
    <StringEnumValue("DropDown Choice")> DropDown_Choice = 7
End Enum
