' Part of a class that cannot be inherited, holding a fixed date-time pattern and one start time
' shared across the type.
Imports Tormevo.Core.Messaging
Imports Tormevo.Model.FileTransfer
Imports Tormevo.DistributionServices
Imports System.Data.Entity
Imports Tormevo.DistributionServices.ReportData
Imports Tormevo.Validations
Imports Tormevo.DistributionServices.DigitalSignature
Imports Tormevo.Framework.Security
Imports System.ServiceModel.Security
Imports System.ServiceModel
Imports Tormevo.Core
Imports System.IO.Compression

Partial Public NotInheritable Class VendorHighRiskAnalyzer

    ''' <summary>
    ''' Uses a 24-hour clock and keeps only hundredths of a second.
    ''' </summary>
    Private Const DateInputFormat As String = "yyyy-MM-dd HH:mm:ss.ff"
    ''' <summary>
    ''' Shared, so all instances see one value, which stays Date.MinValue until assigned.
    ''' </summary>
    Private Shared StartTime As Date
End Class
