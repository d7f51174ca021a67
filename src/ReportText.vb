Imports System.Runtime.Serialization

''' <summary>
''' Holds the default wording. Translations are kept separately in ReportTextLocalized rows that
''' point back to this ID.
''' </summary>
<DataContract()>
Public Class ReportText
    Inherits ModelBase

#Region "Construction"

    ''' <summary>
    ''' Create a new ReportText
    ''' </summary>
    Public Sub New()

    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    '''  Get or set the DefaultText
    ''' </summary>
    <DataMember()>
    Public Property DefaultText As String

#End Region

End Class

''' <summary>
''' A single translation of a ReportText, keyed by ReportTextID and lkLanguageReadID.
''' </summary>
<DataContract()>
Public Class ReportTextLocalized
    Inherits ModelBase

#Region "Construction"

    ''' <summary>
    ''' Create a new ReportTextLocalized
    ''' </summary>
    Public Sub New()

    End Sub

#End Region

#Region "Properties"

    ''' <summary>
    '''  Get or set the ReportTextID
    ''' </summary>
    <DataMember()>
    Public Property ReportTextID As Integer

    ''' <summary>
    '''  Get or set the lkLanguageReadID
    ''' </summary>
    <DataMember()>
    Public Property lkLanguageReadID As Integer

    ''' <summary>
    '''  Get or set the TranslatedText
    ''' </summary>
    <DataMember()>
    Public Property TranslatedText As String

#End Region

End Class
