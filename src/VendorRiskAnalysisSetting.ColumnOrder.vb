' Renumbers the integer order properties named by the TipReportOrderColumns keys, using reflection
' to read and write them. It keeps the current stored order only if every value is at least 4 and
' no two are equal; otherwise it falls back to default display order. Either way, the values are
' rewritten consecutively from 4.
Imports System.Reflection
Imports System.Runtime.Serialization

Partial Public Class VendorRiskAnalysisSetting
    Inherits ModelBase

    Public Sub FixColumnOrder()
        Dim RIATypes = (From c In TipReportColumnCalculations Join co In TipReportOrderColumns On c.ID Equals co.Value Order By c.DefaultDisplayOrder Select co.Key).ToArray()

        Dim _RiskAnalysisSorted = New Dictionary(Of String, Integer)()

        For index As Integer = 0 To RIATypes.Count - 1
            Dim Key = RIATypes(index)
            ' Keys with no matching property default to their display position plus 4.
            Dim matchValue = index + 4
            Dim propInfo = Me.GetType().GetProperty(Key)
            If Not propInfo Is Nothing Then
                matchValue = CInt(propInfo.GetValue(Me, Nothing))
            End If
            _RiskAnalysisSorted.Add(Key, matchValue)
        Next
        Dim _duplications = (From m In _RiskAnalysisSorted
                             Group m By Index = m.Value Into g = Group
                             Select Index, Count = g.Count()
                             Where Index < 4 OrElse Count > 1
                ).ToList
        ' For example, stored values 5, 5, 6 contain a duplicate, so the default order is kept.
        If Not _duplications.Count > 0 Then
            RIATypes = (From i In _RiskAnalysisSorted Order By i.Value Select i.Key).ToArray
        End If
        For index As Integer = 0 To RIATypes.Count - 1
            Dim Key = RIATypes(index)
            Dim propInfo = Me.GetType().GetProperty(Key)
            If Not propInfo Is Nothing Then
                ' For example, stored values 7, 5, 9 are sorted and rewritten as 5→4, 7→5, 9→6.
                propInfo.SetValue(Me, index + 4, Nothing)
            End If
        Next
    End Sub


End Class
