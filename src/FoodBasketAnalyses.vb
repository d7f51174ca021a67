' Holds one food basket analysis result: its date, description, data source, rank position, total
' basket price and peer group percentile with description. Each property is Overridable, so
' derived types can replace it.
Imports System
Imports System.Runtime.Serialization

Public Class FoodBasketAnalyses
  <DataMember()>
  Public Overridable Property ID As Integer
  <DataMember()>
  Public Overridable Property AnalysisDate As DateTime
  <DataMember()>
  Public Overridable Property FoodBasketDescrip As String
  <DataMember()>
  Public Overridable Property DataSource As String
  <DataMember()>
  Public Overridable Property RankPosition As Integer
  <DataMember()>
  Public Overridable Property TotalFoodBasketPrice As Decimal
  <DataMember()>
  Public Overridable Property PeerGroupPercentile As Integer
  <DataMember()>
  Public Overridable Property PeerGroupDescrip As String
End Class
