' Links a formula supplier to an FTP configuration record; its one shared method forwards the
' configuration and supplier ID to the finance data service, which inserts or updates the link and
' returns it.
Imports System.Runtime.Serialization

<DataContract()>
Public Class FormulaSupplierToFtpConfig
    Inherits ModelBase

#Region "Properties"

    <DataMember()>
    Public Property FormulaSupplierID As Integer

    <DataMember()>
    Public Property FtpConfigID As Integer

#End Region

#Region " Public methods for saving and retrieving data "

    Public Shared Function InsertOrUpdateFormulaSupplierToFtpConfig(FtpConfig As Tormevo.Model.FtpConfig, FormulaSupplierID As Integer) As FormulaSupplierToFtpConfig
        Return DataServicesFactory.GetFinanceDataService().InsertOrUpdateFormulaSupplierToFtpConfig(FtpConfig, FormulaSupplierID)
    End Function

#End Region

End Class
