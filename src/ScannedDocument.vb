Imports System.Runtime.Serialization
Imports Tormevo.Common.Server.Utilities

''' <summary>
''' Base for document scans. Only subclasses can be created, and each reports
''' TormevoFileType.ScannedDocument unless FileType is set afterwards.
''' </summary>
<DataContract()> Public MustInherit Class ScannedDocument
    Inherits ModelBase
    Implements ITormevoFile

#Region " Private Members"
    ''' <summary>
    ''' Nullable so a document can be held before it has a key. Nothing and 0 are distinct
    ''' values here.
    ''' </summary>
    Private m_DocumentKey As Nullable(Of Integer)
    Private m_Title As String
    Private m_DateTimeScanned As DateTime
    Private m_ScannedBy As String
    Private m_Comment As String
    ''' <summary>
    ''' The three ITormevoFile fields back properties without DataMember, so they are not
    ''' part of the data contract. The data-contract serializer does not run the constructor, so
    ''' after a round trip FileType holds the enum's zero value rather than ScannedDocument.
    ''' </summary>
    Private m_ServerFilePath As String
    Private m_LocalFilePath As String
    Private m_FileType As TormevoFileType

#End Region

#Region " Constructors "
    ''' <summary>
    ''' Creates a new instance.
    ''' </summary>
    Protected Sub New()
        m_FileType = TormevoFileType.ScannedDocument
    End Sub
#End Region

#Region " Properties "
    ''' <summary>
    ''' Gets/Sets the DocumentKey
    ''' </summary>
    <DataMember()> Public Property DocumentKey() As Nullable(Of Integer)
        Get
            Return m_DocumentKey
        End Get
        Set(ByVal value As Nullable(Of Integer))
            m_DocumentKey = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the Title assigned to this instance.
    ''' </summary>
    <DataMember()> Public Property Title() As String
        Get
            Return m_Title
        End Get
        Set(ByVal value As String)
            m_Title = value
        End Set
    End Property

    ''' <summary>
    ''' Get/Set the date time that the document was scanned.
    ''' </summary>
    <DataMember()> Public Property DateTimeScanned() As DateTime
        Get
            Return m_DateTimeScanned
        End Get
        Set(ByVal value As DateTime)
            m_DateTimeScanned = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the name of the person who scanned the document.
    ''' </summary>
    <DataMember()> Public Property ScannedBy() As String
        Get
            Return m_ScannedBy
        End Get
        Set(ByVal value As String)
            m_ScannedBy = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the comment.
    ''' </summary>
    <DataMember()> Public Property Comment() As String
        Get
            Return m_Comment
        End Get
        Set(ByVal value As String)
            m_Comment = value
        End Set
    End Property
#Region "ITormevoFile implementation"
    ''' <summary>
    ''' Gets the ServerFilePath
    ''' </summary>
    Public Property ServerFilePath As String Implements ITormevoFile.ServerFilePath
        Get
            Return m_ServerFilePath

        End Get
        Set(value As String)
            m_ServerFilePath = value
        End Set
    End Property

    ''' <summary>
    ''' Gets the LocalFilePath
    ''' </summary>
    Public Property LocalFilePath As String Implements ITormevoFile.LocalFilePath
        Get
            Return m_LocalFilePath
        End Get
        Set(value As String)
            m_LocalFilePath = value
        End Set
    End Property
    ''' <summary>
    ''' Gets the File Type.
    ''' </summary>
    Public Property FileType As TormevoFileType Implements ITormevoFile.FileType
        Get
            Return m_FileType
        End Get
        Set(value As TormevoFileType)
            m_FileType = value
        End Set
    End Property
#End Region


#End Region

#Region " Methods "
    ''' <summary>
    ''' Saves a Scanned Docuement
    ''' </summary>
    Public Shared Function SaveScannedDocument(ScannedDocumentList As ScannedDocument) As Integer
        ' Takes a single document despite the parameter name. The Integer returned is the
        ' family data service's result, unchanged.
        Dim ObjEmpdb As IFamilyDataService = DataServicesFactory.GetFamilyDataservice()
        Return ObjEmpdb.SaveScannedDocument(ScannedDocumentList)
    End Function
#End Region

End Class

''' <summary>
''' Besides inheriting ScannedDocument, it carries a separate ScannedDocument reference as a
''' data member, so one serialized instance can nest a second document.
''' </summary>
<DataContract()> Public Class IndividualScannedDocument
    Inherits ScannedDocument

#Region " Properties "
    <DataMember()> Public Property DocumentType As ScannedDocumentType
    <DataMember()> Public Property ScannedDocument As ScannedDocument
#End Region

#Region " Methods "
    ''' <summary>
    ''' Retrieves the scanned documents of an individual.
    ''' </summary>
    Public Shared Function GetIndividualScannedDocuments(FamilyID As Integer, IndividualID As Integer, IsWoman As Boolean) As List(Of IndividualScannedDocument)
        ' IsWoman is passed through unchanged; this class applies no filtering of its own.
        Dim objDB As ICertificationDataService = DataServicesFactory.GetCertificationDataService()
        Return objDB.GetIndividualScannedDocuments(FamilyID, IndividualID, IsWoman)
    End Function
#End Region

End Class
