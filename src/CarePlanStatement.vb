Imports System.Runtime.Serialization

Imports Tormevo.Framework
Imports Tormevo.Logging

Imports Tormevo.Common.ExceptionUtilities

''' <summary>
''' IndividualID and FamilyID are both nullable and nothing here requires either, so this class
''' does not check which owner a statement has.
''' </summary>
<DataContract()>
Public Class CarePlanStatement
    Inherits ModelBase


#Region " Properties "
    ''' <summary>
    ''' The ID of the individual to whom the care plan statement belongs.
    ''' </summary>
    <DataMember()>
    Public Property IndividualID() As Nullable(Of Integer)
        Get
            Return m_IndividualID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            m_IndividualID = value
        End Set
    End Property
    Private m_IndividualID As Nullable(Of Integer)

    ''' <summary>
    ''' The ID of the family to whom the care plan statement belongs.
    ''' </summary>
    <DataMember()>
    Public Property FamilyID() As Nullable(Of Integer)
        Get
            Return m_FamilyID
        End Get
        Set(ByVal value As Nullable(Of Integer))
            m_FamilyID = value
        End Set
    End Property
    Private m_FamilyID As Nullable(Of Integer)

    ''' <summary>
    ''' The text of the care plan summary statement.
    ''' </summary>
    <DataMember()>
    Public Property SummaryStatement() As String
        Get
            Return m_SummaryStatement
        End Get
        Set(ByVal value As String)
            m_SummaryStatement = value
        End Set
    End Property
    Private m_SummaryStatement As String

    ''' <summary>
    ''' Date the summary statement created.
    ''' </summary>
    <DataMember()>
    Public Property StatementDate() As DateTime
        Get
            Return m_StatementDate
        End Get
        Set(ByVal value As DateTime)
            m_StatementDate = value
        End Set
    End Property
    ''' <summary>
    ''' Since the type is not nullable, an unset date stays DateTime.MinValue.
    ''' </summary>
    Private m_StatementDate As DateTime

    ''' <summary>
    ''' Name of the person who entered the statement.
    ''' </summary>
    <DataMember()>
    Public Property EnteredBy() As String
        Get
            Return m_EnteredBy
        End Get
        Set(ByVal value As String)
            m_EnteredBy = value
        End Set
    End Property
    Private m_EnteredBy As String

#End Region

    ''' <summary>
    ''' Parameterless constructor that only runs the base constructor.
    ''' </summary>
    Public Sub New()
        MyBase.New()
    End Sub

    ''' <summary>
    ''' Uses none of this instance's values, so any instance, even a new empty one, returns the
    ''' same list for the same ID.
    ''' </summary>
    Public Function GetIndCarePlanStatements(ByVal IndividualID As Integer) As IList(Of CarePlanStatement)
        Return DataServicesFactory.GetCarePlanDataService().GetIndividualCarePlanStatements(IndividualID)
    End Function

    Public Function GetFamCarePlanStatements(ByVal FamilyID As Integer) As IList(Of CarePlanStatement)
        Return DataServicesFactory.GetCarePlanDataService().GetFamilyCarePlanStatements(FamilyID)
    End Function

    ''' <summary>
    ''' Saves the statement passed in, not this instance.
    ''' </summary>
    Public Sub SubmitSummaryStatement(cps As CarePlanStatement)
        DataServicesFactory.GetCarePlanDataService().AddOrUpdateCarePlanStatement(cps)
    End Sub

End Class
