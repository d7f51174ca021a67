' Holds one serializable NTE rule and forwards every load, save, lookup and name check to the food
' data service, fetched from DataServicesFactory on each call; the class keeps no cache.
' RuleDescription is built on each read from the stored factor and the matching algorithm name,
' and CalculateNte asks the service to compute over a one-month window.
Option Strict On
Option Explicit On
Option Infer Off

Imports System.Runtime.Serialization

''' <summary>
''' Only members marked DataMember are serialized, so RuleDescription is not carried and is
''' recomputed wherever it is read.
''' </summary>
<DataContract()>
Public Class NTERule
    <DataMember()>
    Public Property ID As Integer

    <DataMember()>
    Public Property Name As String

    <DataMember()>
    Public Property ActiveDate As Date

    <DataMember()>
    Public Property InactiveDate As Nullable(Of Date)

    <DataMember()>
    Public Property NTEAlgorithmID As Integer

    <DataMember()>
    Public Property AlgorithmFactor As Decimal

    <DataMember()>
    Public Property NTEDataInputID As Integer

    <DataMember()>
    Public Property IntervalInDays As Integer

    <DataMember()>
    Public Property SpanInDays As Integer

    <DataMember()>
    Public Property MinimumCountToAutomaticallyAccept As Integer

    <DataMember()>
    Public Property AlertPercentageThreshold As Decimal

    Public Shared Function GetAllNteRules() As List(Of NTERule)

        Return DataServicesFactory.GetFoodDataService().GetAllNteRules()

    End Function

    Public Shared Function GetNteRule(ID As Integer) As NTERule

        Return DataServicesFactory.GetFoodDataService().GetNteRule(ID)

    End Function

    Public Shared Function AddOrUpdateNteRule(rule as NTERule) As Integer

        Return DataServicesFactory.GetFoodDataService().AddOrUpdateNteRule(rule)

    End Function

    Public Shared Function GetRuleByUpcID(ByVal upcID As Integer) As NTERule

        Return DataServicesFactory.GetFoodDataService().GetNteRuleByUpcID(upcID)

    End Function

    Public Shared Function CheckNTERuleName(ByVal RuleName As String) As Boolean

        Return DataServicesFactory.GetFoodDataService().CheckNTERuleName(RuleName)

    End Function


    Public Const MarRuleSetID As Integer = 1


    Public ReadOnly Property RuleDescription As String
        Get
            Dim desc As String = ""
            ' Algorithm ID 1 shows the factor as a plain number, so 1234.5 gives "1,234.5"; any
            ' other ID uses the percent format, which multiplies by 100, so 0.15 gives "15.0%".
            If NTEAlgorithmID = 1 Then
                desc = AlgorithmFactor.ToString("#,##0.0")
            Else
                desc = AlgorithmFactor.ToString("#,##0.0%")
            End If

            ' The lookup list is fetched on every read; with no matching entry the description is
            ' only the formatted factor, and each matching entry appends its name.
            Dim theListOne As List(Of Lookup.NTEAlgorithm) = Lookup.NTEAlgorithm.GetAllNTEAlgorithms

            For Each first As Lookup.NTEAlgorithm In theListOne

                If first.ID = NTEAlgorithmID Then
                    desc = desc + " " + first.Name
                End If
            Next

            Return desc
        End Get
    End Property


    Public Shared Function CalculateNte() As Boolean
        Dim stateDate As Date
        Dim endDate As Date
        ' Both ends start at TormevoDate.Today, midnight of the server day; AddMonths clamps to
        ' shorter months, so a window starting on the 31st ends on the 30th when the next month
        ' has 30 days.
        stateDate = TormevoDate.Today.Date
        endDate = TormevoDate.Today.Date.AddMonths(1)
        Return DataServicesFactory.GetFoodDataService().CalculateNte(stateDate, endDate)
    End Function


End Class
