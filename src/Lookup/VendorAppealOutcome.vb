Imports System.Runtime.Serialization

Namespace Lookup
    ''' <summary>
    ''' The three flags are stored independently; nothing here forces IsGranted and IsDenied to
    ''' differ.
    ''' </summary>
    <Serializable()>
    Public Class VendorAppealOutcome
        Inherits LookupBase

#Region "Properties"

        ''' <summary>
        ''' Determines if this outcome considered 'Granted' according to state criteria
        ''' </summary>
        <DataMember()>
        Public Property IsGranted As Boolean
            Get
                Return _IsGranted
            End Get
            Set(value As Boolean)
                _IsGranted = value
            End Set
        End Property
        ''' <summary>
        ''' IsGranted and IsDenied may both be False, leaving an outcome counted as neither.
        ''' </summary>
        Private _IsGranted As Boolean

        ''' <summary>
        ''' Determines if this outcome considered 'Denied' according to state criteria
        ''' </summary>
        <DataMember()>
        Public Property IsDenied As Boolean
            Get
                Return _IsDenied
            End Get
            Set(value As Boolean)
                _IsDenied = value
            End Set
        End Property
        Private _IsDenied As Boolean

        ''' <summary>
        ''' Determines if this outcome comes from a Judicial appeal
        ''' </summary>
        <DataMember()>
        Public Property IsJudicial As Boolean
            Get
                Return _IsJudicial
            End Get
            Set(ByVal value As Boolean)
                _IsJudicial = value
            End Set
        End Property
        ''' <summary>
        ''' Default False when unset; set without regard to the other two flags.
        ''' </summary>
        Private _IsJudicial As Boolean

#End Region
    End Class
End Namespace
