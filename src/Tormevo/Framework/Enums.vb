' Groups application enumerations, several of which carry display or lookup text in attributes.
' Two reflection helpers map between an enum value and its DescriptionAttribute text.
' GetDescription goes from value to text and FromEnumStringValue goes back, and both match on
' Description only.
Imports Tormevo.Model
Imports System.ComponentModel
Imports System.Reflection
Imports Tormevo.Framework.Attributes

Namespace Global.Tormevo.Framework
    Public Class Enums

        Public Enum OnCloseAssessement
            <StringEnumValue("Pass")> Pass = 1
            <StringEnumValue("Fail")> Fail = 2
            <StringEnumValue("Abandon")> Abandon = 3
        End Enum

        Public Enum CommunicationLevel
            <Description("State Level")> StateLevel = 1
            <Description("Agency Level")> AgencyLevel
            <Description("Current User")> CurrentUser
            <Description("System Default")> SystemDefault
        End Enum

        Public Enum AppPermissionType
            Report = 5
        End Enum

        Public Enum CommunicationPreference
            Corporate = 1
            Vendor
            Both
        End Enum

        ''' <summary>
        ''' Members without explicit values number on from 1. Several share a description, such as
        ''' "5" on Caseload, Finance and FarmersMarket.
        ''' </summary>
        Public Enum ReportCategoryToNavModule
            <Description("3")> Appointments = 1
            <Description("5")> Caseload
            <Description("1")> Clinic
            <Description("5")> Finance
            <Description("6")> Operations
            <Description("4")> Redemption
            <Description("2")> Vendor
            <Description("7")> Administration
            <Description("4")> Food
            <Description("5")> FarmersMarket

        End Enum

        ''' <summary>
        ''' ctAlternateFundingSource IDs that food prescription details carry.
        ''' </summary>
        Public Enum AlternativeFundingSource
            Medicaid = 1
        End Enum

        Public Shared ConstVendorStoreType50Percent As String = "50%"

        ''' <summary>
        ''' Finds the enum's field by its name and returns its Description text, or the name itself
        ''' when the member has none. So StateLevel gives "State Level" and Medicaid gives
        ''' "Medicaid". The value must be a defined member for its field to be found.
        ''' </summary>
        Public Shared Function GetDescription(ByVal currentEnum As [Enum]) As String
            Dim strReturn As String = String.Empty
            Dim fi As FieldInfo = currentEnum.GetType().GetField(currentEnum.ToString())

            Dim attributes As DescriptionAttribute = _
                CType(Attribute.GetCustomAttribute(fi, GetType(DescriptionAttribute)), DescriptionAttribute)

            If (Not attributes Is Nothing) Then
                strReturn = attributes.Description
            Else
                strReturn = currentEnum.ToString
            End If
            Return strReturn
        End Function
        Public Shared Function FromEnumStringValue(Of T As Structure)(ByVal description As String) As T
            Dim tFields As FieldInfo() = GetType(T).GetFields
            ' Matches on Description without regard to case. First throws
            ' InvalidOperationException when nothing matches, and for a shared description the
            ' first field that reflection returns wins.
            Return DirectCast(tFields.First(Function(f) f.GetCustomAttributes(GetType(DescriptionAttribute), False).Cast(Of DescriptionAttribute)().Any(Function(a) a.Description.Equals(description, StringComparison.OrdinalIgnoreCase))).GetValue(Nothing), T)
        End Function

    End Class

End Namespace
