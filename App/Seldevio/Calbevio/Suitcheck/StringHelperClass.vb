Namespace Seldevio.Calbevio.Suitcheck
Public Class StringHelperClass
	' trim everything before TrimBeforeStr
	Public Shared Function TrimStartOfStr(ByVal CompleteStr As String, ByVal TrimBeforeStr As String, ByVal RemoveBeforeStrToo As Boolean) As String
		' Uses the first match: ("ab:cd", ":", True) gives "cd", False gives ":cd".
		' A string without TrimBeforeStr has nothing before it to trim.
		Dim start As Integer = CompleteStr.IndexOf(TrimBeforeStr)
		If start = -1 Then
			Return CompleteStr
		End If
		If RemoveBeforeStrToo Then
			start += TrimBeforeStr.Length
		End If
		Return CompleteStr.Substring(start, CompleteStr.Length - start)
	End Function
	' trim everything after trimAfterStr
	Public Shared Function TrimEndOfStr(ByVal CompleteStr As String, ByVal TrimAfterStr As String, ByVal RemoveAfterStrToo As Boolean) As String
		' ("ab:cd", ":", True) gives "ab", False gives "ab:". A string without TrimAfterStr is
		' returned whole.
		Dim start As Integer = CompleteStr.IndexOf(TrimAfterStr)
		If start = -1 Then
			Return CompleteStr
		End If
		start += TrimAfterStr.Length
		If RemoveAfterStrToo Then
			start -= TrimAfterStr.Length
		End If
		Return CompleteStr.Substring(0, start)
	End Function
End Class
End Namespace
