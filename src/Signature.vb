' Holds a captured signature's metadata and the location of its image file, and loads and saves
' signatures through the certification data service. The server location is kept both as the whole
' ServerFilePath and as its ServerName, PathName and FileName parts, each filled lazily from the
' other. Only the parts are data members, so after a round trip the full path is rebuilt from them
' on first read.
Imports System.IO
Imports System.Runtime.Serialization

<DataContract()> Public Class Signature
    Inherits ModelBase
    Implements ITormevoFile

#Region " Private Members "
    Private m_CapturedByAppUserID As Integer
    Private m_DateTimeCaptured As DateTime
    ''' <summary>
    ''' Setting CapturedBy copies its ID into the ID field, but setting CapturedByAppUserID leaves
    ''' this reference as it was, so the two can disagree.
    ''' </summary>
    Private m_CapturedBy As AppUser
    Private m_IsWitness As Boolean
    Private m_ServerFilePath As String
    Private m_LocalFilePath As String
    Private m_ServerName As String
    Private m_PathName As String
    Private m_FileName As String
    Private m_FileType As TormevoFileType

#End Region

#Region " Constructors"
    ''' <summary>
    ''' Creates a new instance.
    ''' </summary>
    Public Sub New()
        ' FileType is not a data member and the data-contract serializer does not run
        ' constructors, so a deserialized Signature holds the enum's zero value here.
        m_FileType = TormevoFileType.Signature
    End Sub
#End Region

#Region " Public Properties "
    ''' <summary>
    ''' Gets/Sets the Captured By AppUserID.
    ''' </summary>
    <DataMember()> Public Property CapturedByAppUserID() As Integer
        Get
            Return m_CapturedByAppUserID
        End Get
        Set(ByVal value As Integer)
            m_CapturedByAppUserID = value
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the Date/Time Captured.
    ''' </summary>
    <DataMember()> Public Property DateTimeCaptured() As DateTime
        Get
            Return m_DateTimeCaptured
        End Get
        Set(ByVal value As DateTime)
            m_DateTimeCaptured = value
        End Set
    End Property


    ''' <summary>
    ''' Gets/Sets the Captured By AppUser.
    ''' </summary>
    <DataMember()> Public Property CapturedBy() As AppUser
        Get
            Return m_CapturedBy
        End Get
        Set(ByVal value As AppUser)
            m_CapturedBy = value
            ' A Nothing user clears the reference but keeps the previous CapturedByAppUserID.
            If value IsNot Nothing Then
                m_CapturedByAppUserID = value.ID
            End If
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets wether a Witness for the participant signing is present.
    ''' </summary>
    <DataMember()> Public Property IsWitness() As Boolean
        Get
            Return m_IsWitness
        End Get
        Set(ByVal value As Boolean)
            m_IsWitness = value
        End Set
    End Property

#Region "ITormevoFile implementation"

    ''' <summary>
    ''' Builds the ServerFilePath property from the ServerName, PathName and FileName properties. 
    ''' If ServerFilePath changes, then ServerName, PathName and FileName are updated.
    ''' </summary>
    Public Property ServerFilePath() As String Implements ITormevoFile.ServerFilePath
        Get
            ' Builds and caches the path only while none is stored, treating a missing PathName as
            ' empty; ServerName \\srv, PathName sigs and FileName a.png give \\srv\sigs\a.png.
            ' Once cached, later changes to the three parts do not alter it.
            If String.IsNullOrEmpty(m_ServerFilePath) AndAlso Not String.IsNullOrEmpty(m_ServerName) AndAlso Not String.IsNullOrEmpty(m_FileName) Then
                m_ServerFilePath = Path.Combine(Path.Combine(m_ServerName, If(m_PathName, String.Empty)), m_FileName)
            End If
            Return m_ServerFilePath
        End Get
        Set(value As String)
            m_ServerFilePath = value
            ' Splitting at once overwrites all three parts, so values set on them earlier are
            ' lost; a null, empty or whitespace path clears them.
            BreakServerFilePath()
        End Set
    End Property

    ''' <summary>
    ''' Gets/Sets the LocalFilePath
    ''' </summary>
    Property LocalFilePath() As String Implements ITormevoFile.LocalFilePath
        Get
            Return m_LocalFilePath
        End Get
        Set(value As String)
            m_LocalFilePath = value
        End Set
    End Property

    ''' <summary>
    ''' Set when Server File Path is set.
    ''' </summary>
    <DataMember()> Public Property ServerName() As String
        Get
            ' The split refills all three parts from the stored full path, not just ServerName.
            If String.IsNullOrEmpty(m_ServerName) AndAlso Not String.IsNullOrEmpty(m_ServerFilePath) Then
                BreakServerFilePath()
            End If
            Return m_ServerName
        End Get
        Set(value As String)
            m_ServerName = value
        End Set
    End Property

    ''' <summary>
    ''' Set when Server File Path is set.
    ''' </summary>
    <DataMember()> Public Property PathName() As String
        Get
            If String.IsNullOrEmpty(m_PathName) AndAlso Not String.IsNullOrEmpty(m_ServerFilePath) Then
                BreakServerFilePath()
            End If
            Return m_PathName
        End Get
        Set(value As String)
            m_PathName = value
        End Set
    End Property

    ''' <summary>
    ''' Set when ServerFilePath is set.
    ''' </summary>
    <DataMember()> Public Property FileName() As String
        Get
            If String.IsNullOrEmpty(m_FileName) AndAlso Not String.IsNullOrEmpty(m_ServerFilePath) Then
                BreakServerFilePath()
            End If

            Return m_FileName
        End Get
        Set(value As String)
            m_FileName = value
        End Set
    End Property

    ''' <summary>
    '''  Records the id of this signatures related Participant, Proxy or Staff.
    ''' </summary>
    <DataMember> Public Property ParentGuardianCareTakerID() As Integer?
    <DataMember> Public Property ProxyID() As Integer?
    <DataMember> Public Property StaffID() As Integer?

    ''' <summary>
    ''' Gets the File Type.
    ''' </summary>
    Public Property FileType() As TormevoFileType Implements ITormevoFile.FileType
        Get
            Return m_FileType
        End Get
        Set(value As TormevoFileType)
            m_FileType = value
        End Set
    End Property
#End Region

#End Region

#Region " Methods"
    ''' <summary>
    ''' Saves the instance.
    ''' </summary>
    Public Sub Save()
        ' Only the ID is copied back from the Signature the service returns; any other values it
        ' holds are not applied to this instance.
        ID = DataServicesFactory.GetCertificationDataService().SaveorUpdateSignature(Me).ID
    End Sub

#End Region

#Region " Private Methods"
    ''' <summary>
    ''' Splits m_ServerFilePath at the first backslash found from index 2 on. For \\srv\sigs\a.png
    ''' that index is 5, giving ServerName \\srv, FileName a.png and a middle length of 16-5-5-1=5,
    ''' the text \sigs, which loses its leading backslash to become sigs. For C:\x\a.png the index
    ''' is 2, so the else branch keeps the backslash: ServerName C:\, length 10-3-5-1=1, PathName x.
    ''' With no folder, as in \\srv\a.png, the length is 0 and PathName becomes Nothing.
    ''' </summary>
    Private Sub BreakServerFilePath()
        If Not String.IsNullOrWhiteSpace(m_ServerFilePath) Then
            ' Starting at index 2 skips the two leading backslashes of a UNC path, so the server
            ' name ends at the next one.
            Dim nSecondBackslash As Integer = m_ServerFilePath.IndexOf("\"c, 2)
            If nSecondBackslash > 2 Then
                m_ServerName = m_ServerFilePath.Substring(0, nSecondBackslash)
            Else
                ' When no backslash occurs from index 2 on, IndexOf returns -1 and ServerName
                ' becomes empty.
                m_ServerName = m_ServerFilePath.Substring(0, nSecondBackslash + 1)
            End If
            m_FileName = Path.GetFileName(m_ServerFilePath)
            Dim len As Integer = m_ServerFilePath.Length - m_ServerName.Length - m_FileName.Length - 1
            If len > 0 Then
                m_PathName = m_ServerFilePath.Substring(m_ServerName.Length, len)
                If m_PathName.StartsWith("\") Then
                    m_PathName = m_PathName.Substring(1)
                End If
            Else
                m_PathName = Nothing
            End If
        Else
            m_ServerName = Nothing
            m_PathName = Nothing
            m_FileName = Nothing
        End If
    End Sub
#End Region

#Region "Shared methods"
    Public Shared Function GetAllSignaturesForCertification(CertificationID As Integer) As List(Of Signature)
        Dim objDB As ICertificationDataService = DataServicesFactory.GetCertificationDataService()
        Return objDB.GetAllSignaturesForCertification(CertificationID)
    End Function

    Public Shared Function GetSignaturebyId(signatureId As Integer) As Signature
        Dim objDB As ICertificationDataService = DataServicesFactory.GetCertificationDataService()
        Return objDB.GetSignaturebyId(signatureId)
    End Function

    ''' <summary>
    ''' Unlike Save, this returns the service's Signature instead of updating the argument's ID; VB
    ''' ignores case in names, so this is the same service method Save calls.
    ''' </summary>
    Public Shared Function SaveOrUpdateSignature(Signature As Signature) As Signature
        Dim objDB As ICertificationDataService = DataServicesFactory.GetCertificationDataService()
        Return objDB.SaveOrUpdateSignature(Signature)
    End Function

#End Region
End Class
