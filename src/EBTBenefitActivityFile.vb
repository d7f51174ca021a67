' Data-contract record of a benefit activity file's name and processing time, which Save persists
' through the food data service.
Imports System.Runtime.Serialization

<DataContract()>
Public Class EBTBenefitActivityFile : Inherits ModelBase

    <DataMember()>
    Public Property EBTBenefitActivityFileName() As String
        Get
            Return _EBTBenefitActivityFileName
        End Get
        Set(ByVal value As String)
            _EBTBenefitActivityFileName = value
        End Set
    End Property
    Private _EBTBenefitActivityFileName As String

    <DataMember()>
    Public Property FileProcessDateTime() As Date
        Get
            Return _FileProcessDateTime
        End Get
        Set(ByVal value As Date)
            _FileProcessDateTime = value
        End Set
    End Property
    Private _FileProcessDateTime As Date

#Region "Methods"

    ''' <summary>
    ''' Passes this object to AddOrUpdateEBTBenefitActivityFile and copies only the ID of the
    ''' returned object back. A new record therefore picks up the ID it was stored under, but no
    ''' other field the service may have changed is copied.
    ''' </summary>
    Public Sub Save()

        ' Save the changes

        ID = DataServicesFactory.GetFoodDataService.AddOrUpdateEBTBenefitActivityFile(Me).ID

    End Sub

#End Region

End Class
