' Holds the position and font settings of one placed text value: a description, x and y
' coordinates, value and type strings, and optional font, size, fixed-width, pitch and
' maximum-length settings. It derives from ModelBase rather than LookupBase, and every property is
' a plain pass-through marked as a data member. The optional settings use Nullable types, so an
' unset value stays distinguishable from zero or False.
Imports System.Runtime.Serialization

Namespace Lookup
    <Serializable()> Public Class CheckPosition
        Inherits ModelBase

        Private _Description As String
        ''' <summary>
        ''' The coordinates are non-nullable integers, so an unset position reads as 0,0; their unit
        ''' is not defined here.
        ''' </summary>
        Private _xPosition As Integer
        Private _yPosition As Integer
        ''' <summary>
        ''' Value and Type are free strings with no check against each other or against MaxLength.
        ''' </summary>
        Private _Value As String
        Private _Type As String
        ''' <summary>
        ''' The three ct-prefixed IDs are Nullable; Nothing means none was supplied, which differs
        ''' from an ID of 0.
        ''' </summary>
        Private _ctFontID As Nullable(Of Integer)
        Private _ctFontStyleID As Nullable(Of Integer)
        Private _ctFontWeightID As Nullable(Of Integer)
        ''' <summary>
        ''' FontSize and Pitch are Nullable too, so readers must check HasValue or handle Nothing
        ''' before using the number.
        ''' </summary>
        Private _FontSize As Nullable(Of Integer)
        ''' <summary>
        ''' Three states: True, False, or Nothing when the setting was never given.
        ''' </summary>
        Private _IsFixedWidth As Nullable(Of Boolean)
        Private _Pitch As Nullable(Of Integer)
        ''' <summary>
        ''' The setter stores any value, including zero or negatives; nothing in this class
        ''' truncates Value to it.
        ''' </summary>
        Private _MaxLength As Nullable(Of Integer)

        <DataMember()> Public Property Description() As String
            Get
                Return _Description
            End Get
            Set(ByVal value As String)
                _Description = value
            End Set
        End Property
        <DataMember()> Public Property xPosition() As Integer
            Get
                Return _xPosition
            End Get
            Set(ByVal value As Integer)
                _xPosition = value
            End Set
        End Property
        <DataMember()> Public Property yPosition() As Integer
            Get
                Return _yPosition
            End Get
            Set(ByVal value As Integer)
                _yPosition = value
            End Set
        End Property
        <DataMember()> Public Property Value() As String
            Get
                Return _Value
            End Get
            Set(ByVal value As String)
                _Value = value
            End Set
        End Property
        <DataMember()> Public Property Type() As String
            Get
                Return _Type
            End Get
            Set(ByVal value As String)
                _Type = value
            End Set
        End Property
        <DataMember()> Public Property ctFontID() As Nullable(Of Integer)
            Get
                Return _ctFontID
            End Get
            Set(ByVal value As Nullable(Of Integer))
                _ctFontID = value
            End Set
        End Property
        <DataMember()> Public Property ctFontStyleID() As Nullable(Of Integer)
            Get
                Return _ctFontStyleID
            End Get
            Set(ByVal value As Nullable(Of Integer))
                _ctFontStyleID = value
            End Set
        End Property
        <DataMember()> Public Property ctFontWeightID() As Nullable(Of Integer)
            Get
                Return _ctFontWeightID
            End Get
            Set(ByVal value As Nullable(Of Integer))
                _ctFontWeightID = value
            End Set
        End Property
        <DataMember()> Public Property FontSize() As Nullable(Of Integer)
            Get
                Return _FontSize
            End Get
            Set(ByVal value As Nullable(Of Integer))
                _FontSize = value
            End Set
        End Property
        <DataMember()> Public Property IsFixedWidth() As Nullable(Of Boolean)
            Get
                Return _IsFixedWidth
            End Get
            Set(ByVal value As Nullable(Of Boolean))
                _IsFixedWidth = value
            End Set
        End Property
        <DataMember()> Public Property Pitch() As Nullable(Of Integer)
            Get
                Return _Pitch
            End Get
            Set(ByVal value As Nullable(Of Integer))
                _Pitch = value
            End Set
        End Property
        <DataMember()> Public Property MaxLength() As Nullable(Of Integer)
            Get
                Return _MaxLength
            End Get
            Set(ByVal value As Nullable(Of Integer))
                _MaxLength = value
            End Set
        End Property
    End Class
End Namespace
