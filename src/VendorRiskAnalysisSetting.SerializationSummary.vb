' Makes VendorRiskAnalysisSetting derive from ModelBase, without adding any members here.
Imports System.Runtime.Serialization

Public Class VendorRiskAnalysisSetting
    Inherits ModelBase

End Class
