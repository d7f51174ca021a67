' Lookup entry tied to an assessment type by ID. The AssessmentType object is resolved lazily from
' Configuration.Current.AssessmentType and cached.
Imports System.Runtime.Serialization

Namespace Lookup
    <Serializable()>
    Public Class InventoryAuditAssessment
        Inherits LookupBase

#Region "Properties"
        <DataMember()>
        Public Property AssessmentTypeID As Integer
            Get
                Return Me._AssessmentTypeID
            End Get
            Set(ByVal value As Integer)
                ' A changed ID drops the cached object, so the next read looks up the new ID;
                ' setting the same ID keeps the cache. Example: with type 2 cached, setting 5
                ' clears it, and the next read finds ID 5.
                If _AssessmentTypeID <> value Then m_AssessmentType = Nothing
                _AssessmentTypeID = value
            End Set
        End Property
        Private _AssessmentTypeID As Integer

        Public Property AssessmentType As AssessmentType
            Get
                ' ID 0 returns Nothing; Single throws when no type, or more than one, has the ID.
                If m_AssessmentType Is Nothing _
                       AndAlso Me.AssessmentTypeID <> 0 Then
                    m_AssessmentType = Configuration.Current.AssessmentType.Where(Function(_Item) _Item.ID = Me.AssessmentTypeID).Single
                End If
                Return m_AssessmentType
            End Get
            Set(ByVal value As AssessmentType)
                ' Nothing throws ArgumentException. The ID is set first because its setter may
                ' clear the cache, and the given object is cached only after that, so it survives.
                If value IsNot Nothing Then
                    Me.AssessmentTypeID = value.ID
                    m_AssessmentType = value
                Else
                    Throw New ArgumentException
                End If
            End Set
        End Property
        Private m_AssessmentType As AssessmentType
#End Region

    End Class
End Namespace
