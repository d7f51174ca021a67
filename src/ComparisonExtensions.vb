' Extension methods that test whether a value matches any of a list of candidates, and that merge,
' remove or de-duplicate elements between collections. Each non-nullable IsIn overload scans its
' ParamArray from front to back and returns at the first equal element, and each IsNotIn simply
' negates the matching IsIn. Most nullable IsIn overloads first ask IsNotEmpty from
' NullableExtensions whether a value is present, then pass the unwrapped value to the non-nullable
' overload, so an empty nullable is not found. The collection helpers rely on each collection's
' own Contains, Add and Remove, so equality follows whatever those implementations use.
Imports System.Collections.ObjectModel
Imports System.Runtime.CompilerServices

Public Module ComparisonExtensions

    ''' <summary>
    ''' This is a linear scan that stops at the first match. A Nothing array and an empty array both
    ''' give False, and a call with no candidates at all passes an empty ParamArray, so x.IsIn() is
    ''' False.
    ''' </summary>
    <Extension()>
    Public Function IsIn(ByVal Value As Boolean, ByVal ParamArray Values() As Boolean) As Boolean

        If Values IsNot Nothing Then

            For Each V As Boolean In Values

                If V = Value Then

                    Return True

                End If

            Next

        End If

        Return False

    End Function

    ''' <summary>
    ''' Unlike the other nullable overloads, an empty Boolean? is not rejected here:
    ''' GetValueOrDefault turns it into False, so Nothing.IsIn(False, True) returns True.
    ''' </summary>
    <Extension()>
    Public Function IsIn(ByVal Value As Boolean?, ByVal ParamArray Values() As Boolean) As Boolean

        Return Value.GetValueOrDefault(False).IsIn(Values)

    End Function

    <Extension()>
    Public Function IsIn(ByVal Value As Byte, ByVal ParamArray Values() As Byte) As Boolean

        If Values IsNot Nothing Then

            For Each V As Byte In Values

                If V = Value Then

                    Return True

                End If

            Next

        End If

        Return False

    End Function

    ''' <summary>
    ''' An empty nullable returns False before the candidates are looked at, even when the array is
    ''' Nothing; a present value is unwrapped and handed to the Byte overload. The Char, Date,
    ''' Decimal, Double, Integer, Long, Short and Single nullable overloads below follow the same
    ''' pattern.
    ''' </summary>
    <Extension()>
    Public Function IsIn(ByVal Value As Byte?, ByVal ParamArray Values() As Byte) As Boolean

        If Value.IsNotEmpty() Then

            Return Value.Value.IsIn(Values)

        Else

            Return False

        End If

    End Function

    <Extension()>
    Public Function IsIn(ByVal Value As Char, ByVal ParamArray Values() As Char) As Boolean

        If Values IsNot Nothing Then

            For Each V As Char In Values

                If V = Value Then

                    Return True

                End If

            Next

        End If

        Return False

    End Function

    <Extension()>
    Public Function IsIn(ByVal Value As Char?, ByVal ParamArray Values() As Char) As Boolean

        If Value.IsNotEmpty() Then

            Return Value.Value.IsIn(Values)

        Else

            Return False

        End If

    End Function

    <Extension()>
    Public Function IsIn(ByVal Value As Date, ByVal ParamArray Values() As Date) As Boolean

        If Values IsNot Nothing Then

            For Each V As Date In Values

                If V = Value Then

                    Return True

                End If

            Next

        End If

        Return False

    End Function

    <Extension()>
    Public Function IsIn(ByVal Value As Date?, ByVal ParamArray Values() As Date) As Boolean

        If Value.IsNotEmpty() Then

            Return Value.Value.IsIn(Values)

        Else

            Return False

        End If

    End Function

    ''' <summary>
    ''' Decimal equality compares numeric value, not scale, so 1.0D.IsIn(1.00D) is True.
    ''' </summary>
    <Extension()>
    Public Function IsIn(ByVal Value As Decimal, ByVal ParamArray Values() As Decimal) As Boolean

        If Values IsNot Nothing Then

            For Each V As Decimal In Values

                If V = Value Then

                    Return True

                End If

            Next

        End If

        Return False

    End Function

    <Extension()>
    Public Function IsIn(ByVal Value As Decimal?, ByVal ParamArray Values() As Decimal) As Boolean

        If Value.IsNotEmpty() Then

            Return Value.Value.IsIn(Values)

        Else

            Return False

        End If

    End Function

    ''' <summary>
    ''' The = operator treats NaN as unequal to everything, itself included, so
    ''' Double.NaN.IsIn(Double.NaN) returns False; the Single overload behaves the same way.
    ''' </summary>
    <Extension()>
    Public Function IsIn(ByVal Value As Double, ByVal ParamArray Values() As Double) As Boolean

        If Values IsNot Nothing Then

            For Each V As Double In Values

                If V = Value Then

                    Return True

                End If

            Next

        End If

        Return False

    End Function

    <Extension()>
    Public Function IsIn(ByVal Value As Double?, ByVal ParamArray Values() As Double) As Boolean

        If Value.IsNotEmpty() Then

            Return Value.Value.IsIn(Values)

        Else

            Return False

        End If

    End Function

    <Extension()>
    Public Function IsIn(ByVal Value As Integer, ByVal ParamArray Values() As Integer) As Boolean

        If Values IsNot Nothing Then

            For Each V As Integer In Values

                If V = Value Then

                    Return True

                End If

            Next

        End If

        Return False

    End Function

    <Extension()>
    Public Function IsIn(ByVal Value As Integer?, ByVal ParamArray Values() As Integer) As Boolean

        If Value.IsNotEmpty() Then

            Return Value.Value.IsIn(Values)

        Else

            Return False

        End If

    End Function

    <Extension()>
    Public Function IsIn(ByVal Value As Long, ByVal ParamArray Values() As Long) As Boolean

        If Values IsNot Nothing Then

            For Each V As Long In Values

                If V = Value Then

                    Return True

                End If

            Next

        End If

        Return False

    End Function

    <Extension()>
    Public Function IsIn(ByVal Value As Long?, ByVal ParamArray Values() As Long) As Boolean

        If Value.IsNotEmpty() Then

            Return Value.Value.IsIn(Values)

        Else

            Return False

        End If

    End Function

    <Extension()>
    Public Function IsIn(ByVal Value As Short, ByVal ParamArray Values() As Short) As Boolean

        If Values IsNot Nothing Then

            For Each V As Short In Values

                If V = Value Then

                    Return True

                End If

            Next

        End If

        Return False

    End Function

    <Extension()>
    Public Function IsIn(ByVal Value As Short?, ByVal ParamArray Values() As Short) As Boolean

        If Value.IsNotEmpty() Then

            Return Value.Value.IsIn(Values)

        Else

            Return False

        End If

    End Function

    <Extension()>
    Public Function IsIn(ByVal Value As Single, ByVal ParamArray Values() As Single) As Boolean

        If Values IsNot Nothing Then

            For Each V As Single In Values

                If V = Value Then

                    Return True

                End If

            Next

        End If

        Return False

    End Function

    <Extension()>
    Public Function IsIn(ByVal Value As Single?, ByVal ParamArray Values() As Single) As Boolean

        If Value.IsNotEmpty() Then

            Return Value.Value.IsIn(Values)

        Else

            Return False

        End If

    End Function

    ''' <summary>
    ''' The comparison ignores case by upper-casing both sides with the current culture's rules, so
    ''' "abc".IsIn("ABC") is True. A Nothing or empty Value returns False at once, even when "" is
    ''' among the candidates, and Nothing candidates are skipped rather than upper-cased.
    ''' </summary>
    <Extension()>
    Public Function IsIn(ByVal Value As String, ByVal ParamArray Values() As String) As Boolean

        If String.IsNullOrEmpty(Value) = False Then

            If Values IsNot Nothing Then

                ' Value is upper-cased once, outside the loop, so each candidate needs only its
                ' own ToUpper; the parameter is ByVal, so the caller's variable keeps its original
                ' casing.
                Value = Value.ToUpper()

                For Each V As String In Values

                    If V IsNot Nothing AndAlso V.ToUpper() = Value Then

                        Return True

                    End If

                Next

            End If

        End If

        Return False

    End Function

    ''' <summary>
    ''' Guid candidates are compared with Equals, which compares the whole 128-bit value.
    ''' </summary>
    <Extension()>
    Public Function IsIn(ByVal Value As Guid, ByVal ParamArray Values() As Guid) As Boolean

        If Values IsNot Nothing Then

            For Each V As Guid In Values

                If V.Equals(Value) Then

                    Return True

                End If

            Next

        End If

        Return False

    End Function

    ''' <summary>
    ''' IsNotEmpty also treats Guid.Empty as absent, so a nullable holding Guid.Empty returns False
    ''' here even when Guid.Empty is among the candidates, whereas the non-nullable overload would
    ''' find it.
    ''' </summary>
    <Extension()>
    Public Function IsIn(ByVal Value As Guid?, ByVal ParamArray Values() As Guid) As Boolean

        If Value.IsNotEmpty() Then

            Return Value.Value.IsIn(Values)

        Else

            Return False

        End If

    End Function

    ''' <summary>
    ''' Every case where IsIn returns False, including a Nothing candidate array or an empty
    ''' nullable, makes IsNotIn True; for example, an empty Integer? is reported as not in any list.
    ''' </summary>
    <Extension()>
    Public Function IsNotIn(ByVal Value As Boolean, ByVal ParamArray Values() As Boolean) As Boolean

        Return Value.IsIn(Values) = False

    End Function

    ''' <summary>
    ''' The Boolean? IsIn maps Nothing to False, so Nothing.IsNotIn(False) is False, unlike the
    ''' other nullable types, where an empty value is always not in the list.
    ''' </summary>
    <Extension()>
    Public Function IsNotIn(ByVal Value As Boolean?, ByVal ParamArray Values() As Boolean) As Boolean

        Return Value.IsIn(Values) = False

    End Function

    <Extension()>
    Public Function IsNotIn(ByVal Value As Byte, ByVal ParamArray Values() As Byte) As Boolean

        Return Value.IsIn(Values) = False

    End Function

    <Extension()>
    Public Function IsNotIn(ByVal Value As Byte?, ByVal ParamArray Values() As Byte) As Boolean

        Return Value.IsIn(Values) = False

    End Function

    <Extension()>
    Public Function IsNotIn(ByVal Value As Char, ByVal ParamArray Values() As Char) As Boolean

        Return Value.IsIn(Values) = False

    End Function

    <Extension()>
    Public Function IsNotIn(ByVal Value As Char?, ByVal ParamArray Values() As Char) As Boolean

        Return Value.IsIn(Values) = False

    End Function

    <Extension()>
    Public Function IsNotIn(ByVal Value As Date, ByVal ParamArray Values() As Date) As Boolean

        Return Value.IsIn(Values) = False

    End Function

    <Extension()>
    Public Function IsNotIn(ByVal Value As Date?, ByVal ParamArray Values() As Date) As Boolean

        Return Value.IsIn(Values) = False

    End Function

    <Extension()>
    Public Function IsNotIn(ByVal Value As Decimal, ByVal ParamArray Values() As Decimal) As Boolean

        Return Value.IsIn(Values) = False

    End Function

    <Extension()>
    Public Function IsNotIn(ByVal Value As Decimal?, ByVal ParamArray Values() As Decimal) As Boolean

        Return Value.IsIn(Values) = False

    End Function

    <Extension()>
    Public Function IsNotIn(ByVal Value As Double, ByVal ParamArray Values() As Double) As Boolean

        Return Value.IsIn(Values) = False

    End Function

    <Extension()>
    Public Function IsNotIn(ByVal Value As Double?, ByVal ParamArray Values() As Double) As Boolean

        Return Value.IsIn(Values) = False

    End Function

    <Extension()>
    Public Function IsNotIn(ByVal Value As Integer, ByVal ParamArray Values() As Integer) As Boolean

        Return Value.IsIn(Values) = False

    End Function

    <Extension()>
    Public Function IsNotIn(ByVal Value As Integer?, ByVal ParamArray Values() As Integer) As Boolean

        Return Value.IsIn(Values) = False

    End Function

    <Extension()>
    Public Function IsNotIn(ByVal Value As Long, ByVal ParamArray Values() As Long) As Boolean

        Return Value.IsIn(Values) = False

    End Function

    <Extension()>
    Public Function IsNotIn(ByVal Value As Long?, ByVal ParamArray Values() As Long) As Boolean

        Return Value.IsIn(Values) = False

    End Function

    <Extension()>
    Public Function IsNotIn(ByVal Value As Short, ByVal ParamArray Values() As Short) As Boolean

        Return Value.IsIn(Values) = False

    End Function

    <Extension()>
    Public Function IsNotIn(ByVal Value As Short?, ByVal ParamArray Values() As Short) As Boolean

        Return Value.IsIn(Values) = False

    End Function

    <Extension()>
    Public Function IsNotIn(ByVal Value As Single, ByVal ParamArray Values() As Single) As Boolean

        Return Value.IsIn(Values) = False

    End Function

    <Extension()>
    Public Function IsNotIn(ByVal Value As Single?, ByVal ParamArray Values() As Single) As Boolean

        Return Value.IsIn(Values) = False

    End Function

    ''' <summary>
    ''' A Nothing or empty string is therefore reported as not in every list, and the test ignores
    ''' case just as IsIn does, so "abc".IsNotIn("ABC") is False.
    ''' </summary>
    <Extension()>
    Public Function IsNotIn(ByVal Value As String, ByVal ParamArray Values() As String) As Boolean

        Return Value.IsIn(Values) = False

    End Function

    <Extension()>
    Public Function IsNotIn(ByVal Value As Guid, ByVal ParamArray Values() As Guid) As Boolean

        Return Value.IsIn(Values) = False

    End Function

    ''' <summary>
    ''' A Guid? holding Guid.Empty counts as not in any list, following the Guid? IsIn rule.
    ''' </summary>
    <Extension()>
    Public Function IsNotIn(ByVal Value As Guid?, ByVal ParamArray Values() As Guid) As Boolean

        Return Value.IsIn(Values) = False

    End Function

    ''' <summary>
    ''' Adds unique entries to a list (similar to AddRange).
    ''' </summary>
    ''' <typeparam name="T">Type of list to merge.</typeparam>
    ''' <param name="self">Current list object</param>
    ''' <param name="collection">Objects to merge to current list object.</param>
    <Extension()>
    Public Sub MergeRange(Of T)(self As IList(Of T), collection As IEnumerable(Of T))

        ' Merging a list into itself would add nothing, because every element is already
        ' present. A Nothing on either side is a no-op.
        If self Is Nothing OrElse collection Is Nothing OrElse self Is collection Then
            Exit Sub
        End If

        ' Contains runs against the growing self, so a value repeated in collection is added only
        ' once, while duplicates already in self are kept. For example, self [a, b] merged with
        ' [b, c, c] becomes [a, b, c]. Each element costs one Contains check, which for a List(Of
        ' T) is a linear search.
        For Each element As T In collection
            If Not self.Contains(element) Then
                self.Add(element)
            End If
        Next

    End Sub
    ''' <summary>
    ''' Adds unique entries to a collection (similar to AddRange).
    ''' </summary>
    ''' <typeparam name="T">Type of collection to merge.</typeparam>
    ''' <param name="self">Current collection object</param>
    ''' <param name="collection">Objects to merge to current collection object.</param>
    <Extension()>
    Public Sub MergeRange(Of T)(self As ICollection(Of T), collection As IEnumerable(Of T))


        ' When the argument is a List(Of T), both overloads apply, and the IList one is chosen as
        ' the more specific because IList(Of T) derives from ICollection(Of T); the two bodies are
        ' identical.
        If self Is Nothing OrElse collection Is Nothing OrElse self Is collection Then
            Exit Sub
        End If

        For Each element As T In collection
            If Not self.Contains(element) Then
                self.Add(element)
            End If
        Next

    End Sub

    ''' <summary>
    ''' Removes entries from a list (similar to RemoveRange).
    ''' </summary>
    ''' <typeparam name="T">Type of list to remove from.</typeparam>
    ''' <param name="self">Current list object</param>
    ''' <param name="collection">Objects to remove from current list object.</param>
    ''' <Extension>
    Public Sub RemoveRange(Of T)(self As IList(Of T), collection As IEnumerable(Of T))

        If self Is Nothing OrElse collection Is Nothing Then
            Exit Sub
        ElseIf self Is collection Then
            ' Removing a collection from itself empties it, and clearing directly avoids
            ' enumerating the same object that the loop below would be removing from, which a
            ' List(Of T) enumerator rejects with an exception once the list changes.
            self.Clear()
        Else

            For Each element As T In collection
                ' The While loop removes every occurrence, not just the first: self [a, b, a, c]
                ' minus [a, x] leaves [b, c], and x, being absent, costs only one Contains check.
                While self.Contains(element)
                    self.Remove(element)
                End While
            Next

        End If

    End Sub

    ''' <summary>
    ''' Removes entries from a collection (similar to RemoveRange).
    ''' </summary>
    ''' <typeparam name="T">Type of collection to remove from.</typeparam>
    ''' <param name="self">Current collection object</param>
    ''' <param name="collection">Objects to remove from current collection object.</param>
    ''' <Extension>
    Public Sub RemoveRange(Of T)(self As ICollection(Of T), collection As IEnumerable(Of T))

        If self Is Nothing OrElse collection Is Nothing Then
            Exit Sub
        ElseIf self Is collection Then
            ' This uses the same identity shortcut as the IList overload, so passing the
            ' collection itself clears it instead of removing element by element.
            self.Clear()
        Else

            For Each element As T In collection
                While self.Contains(element)
                    self.Remove(element)
                End While
            Next

        End If

    End Sub
    ''' <summary>
    ''' Converts IEnumerable(Of T) to ObservableCollection(Of T).
    ''' </summary>
    ''' <typeparam name="T">Type of collection to remove from.</typeparam>
    ''' <param name="self">Current enumerable object</param>
    ''' <returns>ObservableCollection of type Of T</returns>
    <Extension>
    Public Function ToObservableCollection(Of T)(ByVal self As IEnumerable(Of T)) As ObservableCollection(Of T)

        ' A new collection is always returned, and it is empty when self is Nothing, so callers
        ' never receive Nothing.
        Dim ReturnedValue As New ObservableCollection(Of T)

        If self IsNot Nothing Then

            For Each Element As T In self

                ' Elements already added are skipped, so the output holds each distinct value
                ' once, in order of first appearance: [3, 1, 3, 2] becomes [3, 1, 2]. Each
                ' Contains is a linear scan, so n elements can cost about n squared over two
                ' comparisons.
                If ReturnedValue.Contains(Element) = False Then ReturnedValue.Add(Element)

            Next

        End If

        Return ReturnedValue

    End Function

End Module
