' Extension helpers for nullable primitives and strings: emptiness tests, string formatting that
' turns a missing value into an empty string, a tolerant conversion from Object to a requested
' type, first-occurrence string replacement and a padding expander. IsEmpty and IsNotEmpty are the
' shared building block: the ToString overloads call IsEmpty to choose between String.Empty and
' the underlying type's own ToString, and ComparisonExtensions calls IsNotEmpty before matching a
' nullable. SafeCastToType works in stages: it presets a typed default, attempts a direct
' conversion, then retries by underlying type for nullable targets, catching every conversion
' exception along the way. The module has no fields, so no state carries between calls.
Imports System.Runtime.CompilerServices
Imports System.Text

Public Module NullableExtensions

#Region "IsEmpty Functions"

    ''' <summary>
    ''' A nullable counts as empty only when it has no value, so a held 0, False, Char 0 or
    ''' Date.MinValue is not empty. Every IsEmpty overload here follows this rule except the String
    ''' and Guid? ones.
    ''' </summary>
    <Extension()>
    Public Function IsEmpty(ByVal Value As Boolean?) As Boolean

        If Value.HasValue AndAlso Value.HasValue Then

            Return False

        Else

            Return True

        End If

    End Function

    <Extension()>
    Public Function IsEmpty(ByVal Value As Byte?) As Boolean

        If Value.HasValue AndAlso Value.HasValue Then

            Return False

        Else

            Return True

        End If

    End Function

    <Extension()>
    Public Function IsEmpty(ByVal Value As Char?) As Boolean

        If Value.HasValue AndAlso Value.HasValue Then

            Return False

        Else

            Return True

        End If

    End Function

    <Extension()>
    Public Function IsEmpty(ByVal Value As Date?) As Boolean

        If Value.HasValue AndAlso Value.HasValue Then

            Return False

        Else

            Return True

        End If

    End Function

    <Extension()>
    Public Function IsEmpty(ByVal Value As Decimal?) As Boolean

        If Value.HasValue AndAlso Value.HasValue Then

            Return False

        Else

            Return True

        End If

    End Function

    <Extension()>
    Public Function IsEmpty(ByVal Value As Double?) As Boolean

        If Value.HasValue AndAlso Value.HasValue Then

            Return False

        Else

            Return True

        End If

    End Function

    <Extension()>
    Public Function IsEmpty(ByVal Value As Integer?) As Boolean

        If Value.HasValue AndAlso Value.HasValue Then

            Return False

        Else

            Return True

        End If

    End Function

    <Extension()>
    Public Function IsEmpty(ByVal Value As Long?) As Boolean

        If Value.HasValue AndAlso Value.HasValue Then

            Return False

        Else

            Return True

        End If

    End Function

    <Extension()>
    Public Function IsEmpty(ByVal Value As Short?) As Boolean

        If Value.HasValue AndAlso Value.HasValue Then

            Return False

        Else

            Return True

        End If

    End Function

    <Extension()>
    Public Function IsEmpty(ByVal Value As Single?) As Boolean

        If Value.HasValue AndAlso Value.HasValue Then

            Return False

        Else

            Return True

        End If

    End Function

    ''' <summary>
    ''' Nothing and the zero-length string are both empty, but whitespace such as " " is not,
    ''' because only IsNullOrEmpty is checked.
    ''' </summary>
    <Extension()>
    Public Function IsEmpty(ByVal Value As String) As Boolean

        If String.IsNullOrEmpty(Value) Then

            Return True

        Else

            Return False

        End If

    End Function

    ''' <summary>
    ''' Guid? is the one nullable whose held value can still count as empty: both Nothing and
    ''' Guid.Empty return True, so the two are indistinguishable to callers of this function.
    ''' </summary>
    <Extension()>
    Public Function IsEmpty(ByVal Value As Guid?) As Boolean

        If Value.HasValue AndAlso Value.HasValue AndAlso Not Value.Value.Equals(Guid.Empty) Then

            Return False

        Else

            Return True

        End If

    End Function

#End Region

#Region "IsNotEmpty Functions"

    ''' <summary>
    ''' Each IsNotEmpty returns the opposite of the matching IsEmpty for the same input, including
    ''' the String and Guid? rules, so choosing one over Not of the other changes nothing in the
    ''' result.
    ''' </summary>
    <Extension()>
    Public Function IsNotEmpty(ByVal Value As Boolean?) As Boolean

        If Value.HasValue AndAlso Value.HasValue Then

            Return True

        Else

            Return False

        End If

    End Function

    ''' <remarks>Not technically equivalent in use of Not IsEmpty, but clearer than double negative.</remarks>
    <Extension()>
    Public Function IsNotEmpty(ByVal Value As Byte?) As Boolean

        If Value.HasValue AndAlso Value.HasValue Then

            Return True

        Else

            Return False

        End If

    End Function

    <Extension()>
    Public Function IsNotEmpty(ByVal Value As Char?) As Boolean

        If Value.HasValue AndAlso Value.HasValue Then

            Return True

        Else

            Return False

        End If

    End Function

    <Extension()>
    Public Function IsNotEmpty(ByVal Value As Date?) As Boolean

        If Value.HasValue AndAlso Value.HasValue Then

            Return True

        Else

            Return False

        End If

    End Function

    <Extension()>
    Public Function IsNotEmpty(ByVal Value As Decimal?) As Boolean

        If Value.HasValue AndAlso Value.HasValue Then

            Return True

        Else

            Return False

        End If

    End Function

    <Extension()>
    Public Function IsNotEmpty(ByVal Value As Double?) As Boolean

        If Value.HasValue AndAlso Value.HasValue Then

            Return True

        Else

            Return False

        End If

    End Function

    <Extension()>
    Public Function IsNotEmpty(ByVal Value As Integer?) As Boolean

        If Value.HasValue AndAlso Value.HasValue Then

            Return True

        Else

            Return False

        End If

    End Function

    <Extension()>
    Public Function IsNotEmpty(ByVal Value As Long?) As Boolean

        If Value.HasValue AndAlso Value.HasValue Then

            Return True

        Else

            Return False

        End If

    End Function

    <Extension()>
    Public Function IsNotEmpty(ByVal Value As Short?) As Boolean

        If Value.HasValue AndAlso Value.HasValue Then

            Return True

        Else

            Return False

        End If

    End Function

    <Extension()>
    Public Function IsNotEmpty(ByVal Value As Single?) As Boolean

        If Value.HasValue AndAlso Value.HasValue Then

            Return True

        Else

            Return False

        End If

    End Function

    <Extension()>
    Public Function IsNotEmpty(ByVal Value As String) As Boolean

        If String.IsNullOrEmpty(Value) Then

            Return False

        Else

            Return True

        End If

    End Function

    ''' <summary>
    ''' Guid.Empty counts as not present, so the nullable IsIn and IsNotIn in ComparisonExtensions
    ''' treat it exactly like Nothing.
    ''' </summary>
    <Extension()>
    Public Function IsNotEmpty(ByVal Value As Guid?) As Boolean

        If Value.HasValue AndAlso Value.HasValue AndAlso Not Value.Value.Equals(Guid.Empty) Then

            Return True

        Else

            Return False

        End If

    End Function

#End Region
#Region "ReplaceFirst Function"
    ''' <summary>
    ''' Searches the [Value] for the first case of [oldValue] and replaces it with [newValue].
    ''' </summary>
    ''' <param name="value">String to check for existence of [oldValue].</param>
    ''' <param name="oldValue">String to search for.</param>
    ''' <param name="newValue">String to replace [oldValue] if it exists.</param>
    ''' <returns>[value] if [oldValue] is not found.  If [oldValue] is found, then returns a string with the first instance of [oldValue] replaced with [newValue].</returns>
    Public Function ReplaceFirst(ByVal value As String, ByVal oldValue As String, ByVal newValue As String) As String

        'Only attempt the replacement if none of the parameters is empty or nothing.
        If (value.IsNotEmpty()) AndAlso Not (oldValue Is Nothing) AndAlso Not (newValue Is Nothing) Then

            ' IndexOf(String) compares using the current culture, and an empty oldValue is found
            ' at index 0, so ReplaceFirst("abc", "", "X") returns "Xabc".
            Dim index As Integer = value.IndexOf(oldValue)
            'The second part of the concatenation starts at the point of the first occurance of the search-string.

            If index >= 0 Then

                ' This keeps the text before the match, inserts newValue, then resumes after
                ' oldValue.Length characters. For example, "a-b-c" with "-" and "+" finds index 1
                ' and yields "a" & "+" & "b-c" = "a+b-c"; later matches are left as they were.
                Return value.Substring(0, index) & newValue & value.Substring(index + oldValue.Length)

            End If

        End If

        ' This is reached when value is Nothing or empty, when oldValue or newValue is Nothing, or
        ' when there is no match; in each case value comes back unchanged, Nothing included.
        Return value

    End Function


#End Region

#Region "ToString Functions"

    ''' <summary>
    ''' For a call written as x.ToString(), Nullable's own instance ToString takes precedence over
    ''' this extension, since instance members win; this overload runs when called through the
    ''' module directly. Either way a missing value yields String.Empty.
    ''' </summary>
    <Extension()>
    Public Function ToString(ByVal Value As Date?) As String

        ' Value.IsEmpty resolves to the Date? overload, so only a missing value, never
        ' Date.MinValue, gives an empty string.
        If Value.IsEmpty Then

            Return String.Empty

        Else

            Return Value.Value.ToString

        End If

    End Function

    ''' <summary>
    ''' The provider, and in the overloads below the format, go straight to the underlying value's
    ''' ToString, so their meaning and any FormatException come from that type. An empty value
    ''' returns String.Empty without the arguments ever being read.
    ''' </summary>
    <Extension()>
    Public Function ToString(ByVal Value As Date?, ByVal provider As System.IFormatProvider) As String

        If Value.IsEmpty Then

            Return String.Empty

        Else

            Return Value.Value.ToString(provider)

        End If

    End Function

    <Extension()>
    Public Function ToString(ByVal Value As Date?, ByVal format As String) As String

        If Value.IsEmpty Then

            Return String.Empty

        Else

            Return Value.Value.ToString(format)

        End If

    End Function

    <Extension()>
    Public Function ToString(ByVal Value As Date?, ByVal format As String, ByVal provider As System.IFormatProvider) As String

        If Value.IsEmpty Then

            Return String.Empty

        Else

            Return Value.Value.ToString(format, provider)

        End If

    End Function

    ''' <summary>
    ''' Decimal? follows the same four-overload pattern as Date?. Under a culture that uses a period
    ''' separator, a held 2.50D with format "0.0" gives "2.5", while Nothing gives "".
    ''' </summary>
    <Extension()>
    Public Function ToString(ByVal Value As Decimal?) As String

        If Value.IsEmpty Then

            Return String.Empty

        Else

            Return Value.Value.ToString

        End If

    End Function

    <Extension()>
    Public Function ToString(ByVal Value As Decimal?, ByVal provider As System.IFormatProvider) As String

        If Value.IsEmpty Then

            Return String.Empty

        Else

            Return Value.Value.ToString(provider)

        End If

    End Function

    <Extension()>
    Public Function ToString(ByVal Value As Decimal?, ByVal format As String) As String

        If Value.IsEmpty Then

            Return String.Empty

        Else

            Return Value.Value.ToString(format)

        End If

    End Function

    <Extension()>
    Public Function ToString(ByVal Value As Decimal?, ByVal format As String, ByVal provider As System.IFormatProvider) As String

        If Value.IsEmpty Then

            Return String.Empty

        Else

            Return Value.Value.ToString(format, provider)

        End If

    End Function

    ''' <summary>
    ''' A held 0 is not empty and prints as "0"; only Nothing becomes an empty string. The Integer,
    ''' Long, Short and Single overloads below apply the same rule through their own type's
    ''' formatting.
    ''' </summary>
    <Extension()>
    Public Function ToString(ByVal Value As Double?) As String

        If Value.IsEmpty Then

            Return String.Empty

        Else

            Return Value.Value.ToString

        End If

    End Function

    <Extension()>
    Public Function ToString(ByVal Value As Double?, ByVal provider As System.IFormatProvider) As String

        If Value.IsEmpty Then

            Return String.Empty

        Else

            Return Value.Value.ToString(provider)

        End If

    End Function

    <Extension()>
    Public Function ToString(ByVal Value As Double?, ByVal format As String) As String

        If Value.IsEmpty Then

            Return String.Empty

        Else

            Return Value.Value.ToString(format)

        End If

    End Function

    <Extension()>
    Public Function ToString(ByVal Value As Double?, ByVal format As String, ByVal provider As System.IFormatProvider) As String

        If Value.IsEmpty Then

            Return String.Empty

        Else

            Return Value.Value.ToString(format, provider)

        End If

    End Function

    <Extension()>
    Public Function ToString(ByVal Value As Integer?) As String

        If Value.IsEmpty Then

            Return String.Empty

        Else

            Return Value.Value.ToString

        End If

    End Function

    <Extension()>
    Public Function ToString(ByVal Value As Integer?, ByVal provider As System.IFormatProvider) As String

        If Value.IsEmpty Then

            Return String.Empty

        Else

            Return Value.Value.ToString(provider)

        End If

    End Function

    <Extension()>
    Public Function ToString(ByVal Value As Integer?, ByVal format As String) As String

        If Value.IsEmpty Then

            Return String.Empty

        Else

            Return Value.Value.ToString(format)

        End If

    End Function

    <Extension()>
    Public Function ToString(ByVal Value As Integer?, ByVal format As String, ByVal provider As System.IFormatProvider) As String

        If Value.IsEmpty Then

            Return String.Empty

        Else

            Return Value.Value.ToString(format, provider)

        End If

    End Function

    <Extension()>
    Public Function ToString(ByVal Value As Long?) As String

        If Value.IsEmpty Then

            Return String.Empty

        Else

            Return Value.Value.ToString

        End If

    End Function

    <Extension()>
    Public Function ToString(ByVal Value As Long?, ByVal provider As System.IFormatProvider) As String

        If Value.IsEmpty Then

            Return String.Empty

        Else

            Return Value.Value.ToString(provider)

        End If

    End Function

    <Extension()>
    Public Function ToString(ByVal Value As Long?, ByVal format As String) As String

        If Value.IsEmpty Then

            Return String.Empty

        Else

            Return Value.Value.ToString(format)

        End If

    End Function

    <Extension()>
    Public Function ToString(ByVal Value As Long?, ByVal format As String, ByVal provider As System.IFormatProvider) As String

        If Value.IsEmpty Then

            Return String.Empty

        Else

            Return Value.Value.ToString(format, provider)

        End If

    End Function

    <Extension()>
    Public Function ToString(ByVal Value As Short?) As String

        If Value.IsEmpty Then

            Return String.Empty

        Else

            Return Value.Value.ToString

        End If

    End Function

    <Extension()>
    Public Function ToString(ByVal Value As Short?, ByVal provider As System.IFormatProvider) As String

        If Value.IsEmpty Then

            Return String.Empty

        Else

            Return Value.Value.ToString(provider)

        End If

    End Function

    <Extension()>
    Public Function ToString(ByVal Value As Short?, ByVal format As String) As String

        If Value.IsEmpty Then

            Return String.Empty

        Else

            Return Value.Value.ToString(format)

        End If

    End Function

    <Extension()>
    Public Function ToString(ByVal Value As Short?, ByVal format As String, ByVal provider As System.IFormatProvider) As String

        If Value.IsEmpty Then

            Return String.Empty

        Else

            Return Value.Value.ToString(format, provider)

        End If

    End Function

    <Extension()>
    Public Function ToString(ByVal Value As Single?) As String

        If Value.IsEmpty Then

            Return String.Empty

        Else

            Return Value.Value.ToString

        End If

    End Function

    <Extension()>
    Public Function ToString(ByVal Value As Single?, ByVal provider As System.IFormatProvider) As String

        If Value.IsEmpty Then

            Return String.Empty

        Else

            Return Value.Value.ToString(provider)

        End If

    End Function

    <Extension()>
    Public Function ToString(ByVal Value As Single?, ByVal format As String) As String

        If Value.IsEmpty Then

            Return String.Empty

        Else

            Return Value.Value.ToString(format)

        End If

    End Function

    <Extension()>
    Public Function ToString(ByVal Value As Single?, ByVal format As String, ByVal provider As System.IFormatProvider) As String

        If Value.IsEmpty Then

            Return String.Empty

        Else

            Return Value.Value.ToString(format, provider)

        End If

    End Function

#End Region

#Region "SafeCastToType Function"

    ''' <summary>
    ''' Conversion failures never escape: the result is the converted value when a conversion
    ''' succeeds, otherwise a default chosen for the target type. The stages must run in this order,
    ''' because the later stages only overwrite DefaultValue on success.
    ''' </summary>
    <Extension()>
    Public Function SafeCastToType(Of T)(ByVal Value As Object) As T

        ' This stays Nothing for any target whose TypeCode is not listed below, such as a nullable
        ' type, Guid or another structure or class. For those targets, Nothing becomes the result
        ' when every conversion fails.
        Dim DefaultValue As Object = Nothing

        'Convert value to default value one more time so any type safe compiler issues will be triggered.

        Select Case Type.GetTypeCode(GetType(T))

            ' This presets the zero value of the matching primitive type, False or Date.MinValue.
            ' A failed conversion then returns that preset: SafeCastToType(Of Integer)("abc")
            ' cannot convert, so the 0 set here is returned.
            Case TypeCode.Boolean
                DefaultValue = False
            Case TypeCode.Byte
                DefaultValue = CByte(0)
            Case TypeCode.Char
                DefaultValue = ChrW(0)
            Case TypeCode.DateTime
                DefaultValue = Date.MinValue
            Case TypeCode.Decimal
                DefaultValue = CDec(0)
            Case TypeCode.Double
                DefaultValue = CDbl(0)
            Case TypeCode.Int16
                DefaultValue = CShort(0)
            Case TypeCode.Int32
                DefaultValue = CInt(0)
            Case TypeCode.Int64
                DefaultValue = CLng(0)
            Case TypeCode.SByte
                DefaultValue = CSByte(0)
            Case TypeCode.Single
                DefaultValue = CSng(0)
            ' String keeps Nothing, so an input that cannot become a string yields Nothing rather
            ' than an empty string.
            Case TypeCode.String
                DefaultValue = Nothing
            Case TypeCode.UInt16
                DefaultValue = CUShort(0)
            Case TypeCode.UInt32
                DefaultValue = CUInt(0)
            Case TypeCode.UInt64
                DefaultValue = CULng(0)

        End Select

        Dim IsNullable As Boolean = False
        Dim TestNullableType As Type = Nothing

        Try

            ' A successful conversion overwrites the preset. If it throws, control moves to the
            ' Catch, the preset survives, and the nullable retry below becomes possible.
            DefaultValue = CType(Value, T)

        Catch

            ' The type is captured only on failure, so IsNullable can be True only when the direct
            ' conversion threw. The name test matches any type whose lower-cased name contains
            ' "nullable", Nullable`1 included, which is the runtime name of every Nullable(Of T).
            TestNullableType = GetType(T)
            IsNullable = TestNullableType.Name.ToLower.Contains("nullable")

        End Try

        If IsNullable Then

            Try

                ' Each branch converts Value to the nullable's underlying type with VB's
                ' conversion operators, which parse strings and narrow numbers. For an Integer?
                ' target, "42" becomes 42 and 3.7 becomes 4. A nullable of an unlisted type, such
                ' as Guid?, keeps DefaultValue at Nothing, and any exception here is caught and
                ' leaves it unchanged.
                If TestNullableType Is GetType(Nullable(Of Boolean)) Then

                    DefaultValue = CBool(Value)

                ElseIf TestNullableType Is GetType(Nullable(Of Byte)) Then

                    DefaultValue = CByte(Value)

                ElseIf TestNullableType Is GetType(Nullable(Of Char)) Then

                    DefaultValue = CChar(Value)

                ElseIf TestNullableType Is GetType(Nullable(Of Date)) Then

                    DefaultValue = CDate(Value)

                ElseIf TestNullableType Is GetType(Nullable(Of Decimal)) Then

                    DefaultValue = CDec(Value)

                ElseIf TestNullableType Is GetType(Nullable(Of Double)) Then

                    DefaultValue = CDbl(Value)

                ElseIf TestNullableType Is GetType(Nullable(Of Short)) Then

                    DefaultValue = CShort(Value)

                ElseIf TestNullableType Is GetType(Nullable(Of Integer)) Then

                    DefaultValue = CInt(Value)

                ElseIf TestNullableType Is GetType(Nullable(Of Long)) Then

                    DefaultValue = CLng(Value)

                ElseIf TestNullableType Is GetType(Nullable(Of SByte)) Then

                    DefaultValue = CSByte(Value)

                ElseIf TestNullableType Is GetType(Nullable(Of Single)) Then

                    DefaultValue = CSng(Value)

                ElseIf TestNullableType Is GetType(Nullable(Of UShort)) Then

                    DefaultValue = CUShort(Value)

                ElseIf TestNullableType Is GetType(Nullable(Of UInteger)) Then

                    DefaultValue = CUInt(Value)

                ElseIf TestNullableType Is GetType(Nullable(Of ULong)) Then

                    DefaultValue = CULng(Value)

                End If

            Catch 'Do nothing

            End Try

        End If

        ' A Nothing DefaultValue comes back as T's default (an empty nullable, or a zeroed
        ' structure such as Guid) rather than throwing.
        If DefaultValue Is Nothing Then Return Nothing
        ' DefaultValue holds either a value of T's own type or, for a nullable T, a boxed
        ' underlying value, and DirectCast unboxes either form into T.
        Return DirectCast(DefaultValue, T)

    End Function

#End Region

#Region "ToPaddedList Function"
    ''' <summary>
    ''' Returns a list of strings representing the value as it is padded with additional characters in the specified direction.  Only returns as many extra options as it takes to reach the maximum possible length of the string, because no more options are possible.  Returns the string itself if it is longer than the maximum length, the padding string is empty, or the maximum length equals the current length of the string.
    ''' </summary>
    ''' <param name="Value">String to be padded.</param>
    ''' <param name="MaximumLength">Maximum length of the string to match when returning.</param>
    ''' <param name="PaddingString">String to be prefixed or suffixed to the existing string [Value].</param>
    ''' <param name="UseForwardPadding">If True, the [PaddingString] is added between the start of the string and the first byte.  If False, then the [PaddingString] is added between the last byte of the string and the end of the string.</param>
    ''' <remarks>USED IN 835-RECEIVE.  DO NOT DELETE UNTIL REMOVED FROM 835-RECEIVE.</remarks>
    <Extension()>
    Public Function ToPaddedList(ByVal Value As String, ByVal MaximumLength As Integer, ByVal PaddingString As String, ByVal UseForwardPadding As Boolean) As List(Of String)
        'Ensure that the value, even if nothing, is at least an empty string.
        Dim NewValue As String = If(Value, String.Empty)

        'Create the list to return, including the original value.
        Dim Results As New List(Of String)
        ' Because this entry is added before any checks, a Nothing or empty PaddingString, or a
        ' MaximumLength at or below the value's length, returns a list holding just this one
        ' entry.
        Results.Add(NewValue)

        'Continue only if there is padding.
        If (If(PaddingString, String.Empty).Length > 0) Then

            'Create a string builder to facilitate padding.
            Dim NewPad As New StringBuilder(NewValue)

            'Continue until the padded string will reach or exceed the max.
            While NewPad.Length < MaximumLength

                'Pad the string.
                If UseForwardPadding Then

                    'Build the next version of the string by inserting padding before the first character.
                    NewPad.Insert(0, PaddingString)

                Else 'Use back padding.

                    'Build the next version of the string by appending padding after the last character.
                    NewPad.Append(PaddingString)

                End If

                ' One entry is added per padding step, and the length is tested before padding, so
                ' the last entry can exceed MaximumLength when PaddingString has more than one
                ' character. "7" with MaximumLength 4 and "00" gives "7", "007", "00007"; with
                ' "0", MaximumLength 3 and forward padding it gives "7", "07", "007".
                Results.Add(NewPad.ToString)

            End While

        End If

        ' Entries grow in length after the original. With back padding the same "7", "0", 3 call
        ' gives "7", "70", "700", so callers that expect leading zeros must pass True for
        ' UseForwardPadding.
        Return Results

    End Function

#End Region

End Module
