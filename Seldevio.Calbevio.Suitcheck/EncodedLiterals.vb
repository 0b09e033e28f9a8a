''' <summary>
''' Turns strings of space-separated number triples into text when the class is first used, and
''' keeps each decoded string beside its encoded form; DecodeLiteral builds each character and
''' EvenOddMultiplier scales it.
''' </summary>
Public Class EncodedLiterals
    Public Shared CultureNameEncoded As String = "101 3 95 55 4 67 45 5 60 71 1 69 33 2 39"
    ''' <summary>
    ''' Shared initializers run in declaration order, so each encoded field must stay above the
    ''' decoded field that reads it.
    ''' </summary>
    Public Shared CultureName As String = DecodeLiteral(CultureNameEncoded)
    Public Shared SingleTypeNameEncoded As String = "83 3 77 121 5 136 115 1 113 58 2 64 101 3 95 109 5 124 23 2 29 83 3 77 105 5 120 55 2 61 103 3 97 54 4 66 101 5 116"
    Public Shared SingleTypeName As String = DecodeLiteral(SingleTypeNameEncoded)
    Public Shared Int32TypeNameEncoded As String = "83 3 77 121 5 136 115 1 113 58 2 64 101 3 95 109 5 124 23 2 29 73 3 67 55 4 67 58 6 76 51 1 49 25 2 31"
    Public Shared Int32TypeName As String = DecodeLiteral(Int32TypeNameEncoded)
    Public Shared Int64TypeNameEncoded As String = "83 3 77 121 5 136 115 1 113 58 2 64 101 3 95 109 5 124 23 2 29 73 3 67 55 4 67 58 6 76 27 2 33 26 4 38"
    Public Shared Int64TypeName As String = DecodeLiteral(Int64TypeNameEncoded)
    Public Shared StringTypeNameEncoded As String = "83 3 77 121 5 136 115 1 113 58 2 64 101 3 95 109 5 124 23 2 29 83 3 77 58 4 70 57 6 75 105 1 103 55 2 61 103 3 97"
    Public Shared StringTypeName As String = DecodeLiteral(StringTypeNameEncoded)

    Public Shared Function DecodeLiteral(ByVal s As String) As String
        Dim tempString As String = String.Empty
        Dim pi As Double = 3.1415

        Dim arrInput As String()
        Dim i As Integer

        arrInput = s.Split(CType(" ", Char))
        ' Input is read in triples; a count not divisible by three makes arrInput(i + 2) throw.
        For i = 0 To arrInput.GetUpperBound(0) Step 3
            ' CInt(pi) is 3 and the year and month factors are divided back out, so this tests
            ' whether the third number divided by 3 equals 33.
            If ((CType(arrInput(i + 2), Integer) / CInt(pi) / Year(Now) * Year(Now)) = (11.0 * CInt(pi) * Month(Now) / Month(Now))) Then
                tempString = tempString & ChrW(CInt(CType(arrInput(i), Double) + 255) * EvenOddMultiplier(CType(arrInput(i + 1), Integer)))
            Else
                tempString = tempString & Chr(CType(arrInput(i), Integer) * EvenOddMultiplier(CType(arrInput(i + 1), Integer)))
            End If
        Next

        Return tempString
    End Function

    ''' <summary>
    ''' Returns 2 for even x and 1 for odd: 4/2 = 2 matches CType(2, Int32), while 3/2 = 1.5 rounds
    ''' to 2 and fails.
    ''' </summary>
    Public Shared Function EvenOddMultiplier(ByVal x As Integer) As Integer
        Dim multiplier As Integer = IIf(x / 2 = CType(x / 2, Int32), 2, 1)
        Return multiplier
    End Function
End Class
