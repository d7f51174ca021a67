' Holds the settings of a vendor training event type: name, display order, clinic, flags for
' enabling, online, open-access and overbooking, default, minimum, maximum and incremental times,
' and an optional provider start and end. CopyValuesTo writes every one of these and the inherited
' ID onto another instance.
Imports System.Runtime.Serialization
Public Class VendorTrainingEventType
    Inherits ModelBase
    <DataMember>
    Public Property Name As String
    <DataMember>
    Public Property DisplayOrder As Integer
    <DataMember>
    Public Property ClinicID As Integer
    <DataMember>
    Public Property IsEnabled As Boolean
    <DataMember>
    Public Property IsSystemDefined As Boolean
    <DataMember>
    Public Property IsNutritionEducationSubType As Boolean
    <DataMember>
    Public Property DefaultTime As Integer
    <DataMember>
    Public Property MinimumTime As Integer
    <DataMember>
    Public Property MaximumTime As Integer
    <DataMember>
    Public Property IncreamentalDuration As Integer
    <DataMember>
    Public Property IsAvailableOnline As Boolean
    <DataMember>
    Public Property IsOverbookingAllowed As Boolean
    <DataMember>
    Public Property IsAvailableOpenAccess As Boolean
    ''' <summary>
    ''' Nullable, so an unset provider start stays Nothing rather than 0, and CopyValuesTo carries
    ''' it across as Nothing.
    ''' </summary>
    <DataMember>
    Public Property ProviderStartTime As Integer?
    <DataMember>
    Public Property ProviderEndTime As Integer?
    <DataMember>
    Public Property IsNonWic As Boolean
    ''' <summary>
    ''' Only members of the target are set and its reference is never replaced, so ByRef has no
    ''' visible effect; ID is copied too, so the target then stands for the same record. A property
    ''' added to the class is copied only if a line is added here.
    ''' </summary>
    Public Sub CopyValuesTo(ByRef Target As VendorTrainingEventType)
        With Target
            .ID = ID
            .Name = Name
            .DisplayOrder = DisplayOrder
            .ClinicID = ClinicID
            .IsEnabled = IsEnabled
            .IsSystemDefined = IsSystemDefined
            .IsNutritionEducationSubType = IsNutritionEducationSubType
            .DefaultTime = DefaultTime
            .MinimumTime = MinimumTime
            .MaximumTime = MaximumTime
            .IncreamentalDuration = IncreamentalDuration
            .IsAvailableOnline = IsAvailableOnline
            .IsAvailableOpenAccess = IsAvailableOpenAccess
            .IsOverbookingAllowed = IsOverbookingAllowed
            .ProviderStartTime = ProviderStartTime
            .ProviderEndTime = ProviderEndTime
            .IsNonWic = IsNonWic
        End With
    End Sub
End Class
