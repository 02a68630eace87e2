''' <summary>
''' Turns constant values into Visual Basic literal source text: ResolveValue dispatches on the
''' value's runtime type and hands single characters to ResolveChar, which quotes printable
''' characters and writes the rest as ChrW calls.
''' </summary>
Module UtilityShared

    ''' <summary>
    ''' Control characters, surrogate halves and code points FFFE and FFFF become ChrW(code), so a
    ''' tab gives ChrW(9). Anything else is quoted with embedded quotes doubled, plus a c suffix
    ''' when CharConstant is set.
    ''' </summary>
    Public Function ResolveChar(ByVal c As Char, ByVal CharConstant As Boolean) As String
        Select Case Char.IsControl(c)
            Case True
                Return "ChrW(" & AscW(c).ToString & ")"
            Case Else
                If Char.IsSurrogate(c) Then
                    Return "ChrW(" & AscW(c).ToString & ")"
                End If
                Select Case c
                    Case Is < ChrW(&HFFFE)

                    Case Else
                        Return "ChrW(" & AscW(c).ToString & ")"
                End Select
        End Select
        If CharConstant Then
            Return """" & Replace(c, """", """""") & """c"
        Else
            Return """" & Replace(c, """", """""") & """"
        End If
    End Function

    Public Function ResolveValue(ByVal value As Object) As String
        If value Is Nothing Then
            Return "Nothing"
        ElseIf TypeOf value Is Char Then
            Return ResolveChar(CType(value, Char), True)
        ElseIf TypeOf value Is String Then
            ' A one-character string goes through ResolveChar without the c suffix, so it stays a
            ' String literal.
            Select Case Len(value)
                Case 1
                    Return ResolveChar(CType(value, Char), False)
                Case Else
                    If value = vbCrLf Then
                        Return "ChrW(13) & ChrW(10)"
                    End If
                    Return """" & Replace(value, """", """""") & """"
            End Select
        ElseIf TypeOf value Is Boolean Then
            If CBool(value) Then
                Return "True"
            Else
                Return "False"
            End If
        ElseIf TypeOf value Is Date Then
            ' VB date literals are month-first; in a .NET format, M is the month, mm the minutes
            ' and tt the AM/PM designator.
            Return "#" & CDate(value).ToString("M\/d\/yyyy h\:mm\:ss tt", Globalization.CultureInfo.InvariantCulture) & "#"
        ElseIf IsNumeric(value) Then
            ' Str always uses a period as decimal separator and puts a leading space before
            ' non-negative numbers, which LTrim removes.
            Return LTrim(Str(value))
        ElseIf value Is Nothing Then
            Return "Nothing"
        Else
            Return value.ToString
        End If
    End Function

End Module
