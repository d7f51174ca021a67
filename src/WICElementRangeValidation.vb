' Checks a decimal test value for one element against up to four thresholds, two implausible and
' two impossible. Each range record stores its thresholds as nullable IDs, and the threshold
' properties resolve them lazily from WICElementThreshold.WICElementThresholds and keep the
' object. Validate finds the range record for the element and uses GetOperator to turn each
' threshold's operator into a comparison. It runs each comparison as comparison(TestValue,
' threshold Value), and a True result means that bound failed. Implausible results are decided
' first and impossible results second, so an impossible failure replaces any implausible one.
Imports System.Runtime.Serialization

<DataContract()>
Public Class WICElementRangeValidation
    Inherits ModelBase

    <DataMember> Public Property ElementName() As String
    <DataMember> Public Property Description() As String
    ''' <summary>
    ''' Any of these four IDs may be Nothing; the matching threshold property then returns Nothing
    ''' and Validate skips that bound.
    ''' </summary>
    <DataMember> Public Property ImplausableMinThresholdID() As Nullable(Of Integer)
    <DataMember> Public Property ImplausableMaxThresholdID() As Nullable(Of Integer)
    <DataMember> Public Property ImpossibleMinThresholdID() As Nullable(Of Integer)
    <DataMember> Public Property ImpossibleMaxThresholdID() As Nullable(Of Integer)

    Public Property ImplausableMinThreshold() As WICElementThreshold
        Get
            ' The ID is resolved only once, and after that the stored object is returned even if
            ' ImplausableMinThresholdID is later changed directly, so change thresholds through
            ' the setter to keep both in step. Single throws if the cached list holds no threshold
            ' with this ID, or more than one.
            If m_ImplausableMinThreshold Is Nothing AndAlso Not ImplausableMinThresholdID Is Nothing Then
                m_ImplausableMinThreshold = (From _Item In WICElementThreshold.WICElementThresholds Where _Item.ID = ImplausableMinThresholdID).Single
            End If
            Return m_ImplausableMinThreshold
        End Get
        Set(ByVal value As WICElementThreshold)
            ' The setter writes the ID and the object together, so the getter does no lookup
            ' afterwards.
            ImplausableMinThresholdID = value.ID
            m_ImplausableMinThreshold = value
        End Set
    End Property
    Private m_ImplausableMinThreshold As WICElementThreshold

    Public Property ImplausableMaxThreshold() As WICElementThreshold
        Get
            ' Same lazy lookup as ImplausableMinThreshold, keyed by ImplausableMaxThresholdID.
            If m_ImplausableMaxThreshold Is Nothing AndAlso Not ImplausableMaxThresholdID Is Nothing Then
                m_ImplausableMaxThreshold = (From _Item In WICElementThreshold.WICElementThresholds Where _Item.ID = ImplausableMaxThresholdID).Single
            End If
            Return m_ImplausableMaxThreshold
        End Get
        Set(ByVal value As WICElementThreshold)
            ImplausableMaxThresholdID = value.ID
            m_ImplausableMaxThreshold = value
        End Set
    End Property
    Private m_ImplausableMaxThreshold As WICElementThreshold

    Public Property ImpossibleMinThreshold() As WICElementThreshold
        Get
            ' Same lazy lookup, keyed by ImpossibleMinThresholdID.
            If m_ImpossibleMinThreshold Is Nothing AndAlso Not ImpossibleMinThresholdID Is Nothing Then
                m_ImpossibleMinThreshold = (From _Item In WICElementThreshold.WICElementThresholds Where _Item.ID = ImpossibleMinThresholdID).Single
            End If
            Return m_ImpossibleMinThreshold
        End Get
        Set(ByVal value As WICElementThreshold)
            ImpossibleMinThresholdID = value.ID
            m_ImpossibleMinThreshold = value
        End Set
    End Property
    Private m_ImpossibleMinThreshold As WICElementThreshold

    Public Property ImpossibleMaxThreshold() As WICElementThreshold
        Get
            ' Same lazy lookup, keyed by ImpossibleMaxThresholdID.
            If m_ImpossibleMaxThreshold Is Nothing AndAlso Not ImpossibleMaxThresholdID Is Nothing Then
                m_ImpossibleMaxThreshold = (From _Item In WICElementThreshold.WICElementThresholds Where _Item.ID = ImpossibleMaxThresholdID).Single
            End If
            Return m_ImpossibleMaxThreshold
        End Get
        Set(ByVal value As WICElementThreshold)
            ImpossibleMaxThresholdID = value.ID
            m_ImpossibleMaxThreshold = value
        End Set
    End Property
    Private m_ImpossibleMaxThreshold As WICElementThreshold

    Public Shared ReadOnly Property WICElementRangeValidations As IList(Of WICElementRangeValidation)
        Get
            ' The list is read from Cache each time, and Validate searches it on every call.
            Return Cache.RetrieveList(Of WICElementRangeValidation)(0)
        End Get
    End Property

    ''' <summary>
    ''' The result starts as Valid, so an element with no range record, or with no thresholds set,
    ''' returns Valid with no Min or Max values.
    ''' </summary>
    Public Shared Function Validate(ByVal WICElement As WICElement, ByVal TestValue As Decimal) As WICElementValidationResultItem
        Dim _WICElementValidationResultItem As New WICElementValidationResultItem() With {.Result = WICElementValidationResult.Valid}
        ' Each nullable result stays Nothing when its threshold is absent, which lets the later
        ' blocks tell a bound that was not checked apart from one that passed.
        Dim _IPMin As Func(Of Decimal, Decimal, Boolean), _IPMax As Func(Of Decimal, Decimal, Boolean), _IPMinResult As Nullable(Of Boolean) = Nothing, _IPMaxResult As Nullable(Of Boolean) = Nothing, _ImplausibleChecked As Boolean = False
        Dim _IPPMin As Func(Of Decimal, Decimal, Boolean), _IPPMax As Func(Of Decimal, Decimal, Boolean), _IPPMinResult As Nullable(Of Boolean) = Nothing, _IPPMaxResult As Nullable(Of Boolean) = Nothing, _ImpossibleChecked As Boolean = False

        'Fetch the specific WICElementRangeValidation object
        Dim _WICElementRangeValidation As WICElementRangeValidation = (From _RV In WICElementRangeValidations Where _RV.ID = WICElement).SingleOrDefault

        ' The lookup just above matches a record whose ID equals the WICElement argument;
        ' SingleOrDefault gives Nothing when none matches and throws when more than one does.
        If Not _WICElementRangeValidation Is Nothing Then
            'First lets find the appropriate argument operators for checking implausable and impossible ranges
            If Not _WICElementRangeValidation.ImplausableMinThreshold Is Nothing Then
                _IPMin = GetOperator(_WICElementRangeValidation.ImplausableMinThreshold.Operator.OperatorNameEnum)
                ' The threshold operator states the failing condition. For example, a LESS_THAN
                ' threshold of 10 with TestValue 5 evaluates 5 < 10 as True, and that later marks
                ' the implausible minimum as failed.
                _IPMinResult = _IPMin.Invoke(TestValue, _WICElementRangeValidation.ImplausableMinThreshold.Value)
            End If
            If Not _WICElementRangeValidation.ImplausableMaxThreshold Is Nothing Then
                _IPMax = GetOperator(_WICElementRangeValidation.ImplausableMaxThreshold.Operator.OperatorNameEnum)
                _IPMaxResult = _IPMax.Invoke(TestValue, _WICElementRangeValidation.ImplausableMaxThreshold.Value)
            End If
            ' _ImplausibleChecked is True when at least one implausible bound exists; the
            ' impossible blocks use it so they do not reset an implausible failure to Valid.
            If _IPMaxResult.HasValue OrElse _IPMinResult.HasValue Then
                _ImplausibleChecked = True
            End If
            If Not _WICElementRangeValidation.ImpossibleMinThreshold Is Nothing Then
                _IPPMin = GetOperator(_WICElementRangeValidation.ImpossibleMinThreshold.Operator.OperatorNameEnum)
                _IPPMinResult = _IPPMin.Invoke(TestValue, _WICElementRangeValidation.ImpossibleMinThreshold.Value)
            End If
            If Not _WICElementRangeValidation.ImpossibleMaxThreshold Is Nothing Then
                _IPPMax = GetOperator(_WICElementRangeValidation.ImpossibleMaxThreshold.Operator.OperatorNameEnum)
                _IPPMaxResult = _IPPMax.Invoke(TestValue, _WICElementRangeValidation.ImpossibleMaxThreshold.Value)
            End If
            ' _ImpossibleChecked plays the same part for the implausible blocks below, which run
            ' first.
            If _IPPMaxResult.HasValue OrElse _IPPMinResult.HasValue Then
                _ImpossibleChecked = True
            End If

        Else
            'If we do not have a specific WICElementRangeValidation object, there is no point continuing
            _WICElementValidationResultItem = New WICElementValidationResultItem() With {.Result = WICElementValidationResult.Valid}
        End If

        'Check all combinations of Implausible Max and Min 
        If _IPMinResult.HasValue AndAlso _IPMaxResult.HasValue Then
            ' With both bounds present, failing either one gives the combined Max_Min result,
            ' which carries both threshold values. If neither fails, the result is reset to Valid
            ' only when no impossible bound exists, and otherwise the impossible blocks decide.
            If _IPMaxResult OrElse _IPMinResult Then
                _WICElementValidationResultItem = New WICElementValidationResultItem() With {
                    .Result = WICElementValidationResult.Failed_Implausable_Max_Min,
                    .MinValue = _WICElementRangeValidation.ImplausableMinThreshold.Value,
                    .MaxValue = _WICElementRangeValidation.ImplausableMaxThreshold.Value
                    }
            ElseIf Not _ImpossibleChecked Then
                _WICElementValidationResultItem = New WICElementValidationResultItem() With {.Result = WICElementValidationResult.Valid}
            End If
        ElseIf _IPMinResult.HasValue Then
            ' Only a minimum exists in this branch, so a failure reports MinValue alone.
            If _IPMinResult Then
                _WICElementValidationResultItem = New WICElementValidationResultItem() With {
                    .Result = WICElementValidationResult.Failed_Implausable_Min,
                    .MinValue = _WICElementRangeValidation.ImplausableMinThreshold.Value
                    }
            ElseIf Not _ImpossibleChecked Then
                _WICElementValidationResultItem = New WICElementValidationResultItem() With {.Result = WICElementValidationResult.Valid}
            End If
        ElseIf _IPMaxResult.HasValue Then
            If _IPMaxResult Then
                _WICElementValidationResultItem = New WICElementValidationResultItem() With {
                    .Result = WICElementValidationResult.Failed_Implausable_Max,
                    .MaxValue = _WICElementRangeValidation.ImplausableMaxThreshold.Value
                    }
            ElseIf Not _ImpossibleChecked Then
                _WICElementValidationResultItem = New WICElementValidationResultItem() With {.Result = WICElementValidationResult.Valid}
            End If
        End If
        'Check all combinations of Impossible Max and Min
        If _IPPMinResult.HasValue AndAlso _IPPMaxResult.HasValue Then
            If _IPPMaxResult OrElse _IPPMinResult Then
                _WICElementValidationResultItem = New WICElementValidationResultItem() With {
                    .Result = WICElementValidationResult.Failed_Impossible_Max_Min,
                    .MinValue = _WICElementRangeValidation.ImpossibleMinThreshold.Value,
                    .MaxValue = _WICElementRangeValidation.ImpossibleMaxThreshold.Value
                    }
            ElseIf Not _ImplausibleChecked Then
                ' This reset is skipped when implausible bounds were checked, because the result
                ' already reflects them, whether they passed or failed.
                _WICElementValidationResultItem = New WICElementValidationResultItem() With {.Result = WICElementValidationResult.Valid}
            End If
        ElseIf _IPPMinResult.HasValue Then
            If _IPPMinResult Then
                _WICElementValidationResultItem = New WICElementValidationResultItem() With {
                    .Result = WICElementValidationResult.Failed_Impossible_Min,
                    .MinValue = _WICElementRangeValidation.ImpossibleMinThreshold.Value
                    }
            ElseIf Not _ImplausibleChecked Then
                ' With TestValue 5, an implausible min LESS_THAN 10 and an impossible min
                ' LESS_THAN 0, this reset is skipped, so the result stays Failed_Implausable_Min
                ' with MinValue 10.
                _WICElementValidationResultItem = New WICElementValidationResultItem() With {.Result = WICElementValidationResult.Valid}
            End If
        ElseIf _IPPMaxResult.HasValue Then
            If _IPPMaxResult Then
                _WICElementValidationResultItem = New WICElementValidationResultItem() With {
                    .Result = WICElementValidationResult.Failed_Impossible_Max,
                    .MaxValue = _WICElementRangeValidation.ImpossibleMaxThreshold.Value
                    }
            ElseIf Not _ImplausibleChecked Then
                _WICElementValidationResultItem = New WICElementValidationResultItem() With {.Result = WICElementValidationResult.Valid}
            End If
        End If

        'Return the result for specific WICElement
        Return _WICElementValidationResultItem
    End Function

    ''' <summary>
    ''' Maps an operator name to a comparison taking (TestValue, threshold Value); any name not
    ''' listed in the Select Case returns Nothing.
    ''' </summary>
    Private Shared Function GetOperator(ByVal OperatorNameEnum As Lookup.Operator.OperatorName) As Func(Of Decimal, Decimal, Boolean)
        Dim _GreaterThanOperator As Func(Of Decimal, Decimal, Boolean) = Function(a As Decimal, b As Decimal) a > b
        Dim _LessThanOperator As Func(Of Decimal, Decimal, Boolean) = Function(a As Decimal, b As Decimal) a < b
        Dim _LessThanOrEqualToOperator As Func(Of Decimal, Decimal, Boolean) = Function(a As Decimal, b As Decimal) a <= b
        Dim _GreaterThanOrEqualToOperator As Func(Of Decimal, Decimal, Boolean) = Function(a As Decimal, b As Decimal) a >= b
        Dim _EqualToOperator As Func(Of Decimal, Decimal, Boolean) = Function(a As Decimal, b As Decimal) a = b
        Dim _Operator As Func(Of Decimal, Decimal, Boolean) = Nothing

        Select Case OperatorNameEnum
            Case Lookup.Operator.OperatorName.LESS_THAN
                _Operator = _LessThanOperator
            Case Lookup.Operator.OperatorName.LESS_THAN_OR_EQUAL
                _Operator = _LessThanOrEqualToOperator
            Case Lookup.Operator.OperatorName.GREATER_THAN
                _Operator = _GreaterThanOperator
            Case Lookup.Operator.OperatorName.GREATER_THAN_OR_EQUAL
                _Operator = _GreaterThanOrEqualToOperator
            Case Lookup.Operator.OperatorName.EQUAL
                _Operator = _EqualToOperator
        End Select
        Return _Operator
    End Function

End Class
