''' <summary>
''' Converts a numeric string between bases 2, 8, 10 and 16 by parsing it into an integer with
''' Convert and formatting it back out in the target base. A matching source and target base returns
''' the input unchanged without parsing it.
''' </summary>
Public Class NumberConverter
 Public Function ConvertBase(ByVal value As String, ByVal sourceBase As Integer, ByVal targetBase As Integer)
        ' Callers get "0" when either base is not 2, 8, 10 or 16, because no block then assigns a
        ' result.
        Dim result As String = "0"
        If sourceBase = 2 Then
            If targetBase = 2 Then
                result = value
            End If

            If targetBase = 8 Then
                ' Binary input is parsed as a 64-bit Long, while the other source bases parse into
                ' 32-bit Integers; "1010" gives 10, formatted as "12".
                Dim number As Long = Convert.ToInt64(value, 2)
                result = Convert.ToString(number, 8)
            End If

            If targetBase = 10 Then
                ' The Long becomes its decimal string by implicit conversion on assignment to the
                ' String result.
                result = Convert.ToInt64(value, 2)
            End If

            If targetBase = 16 Then
                Dim number As Long = Convert.ToInt64(value, 2)
                ' Convert.ToString writes lowercase hex digits, so "11111111" becomes "ff".
                result = Convert.ToString(number, 16)
            End If
        End If

        If sourceBase = 8 Then
            If targetBase = 2 Then
                Dim number As Integer = Convert.ToInt32(value, 8)
                result = Convert.ToString(number, 2)
            End If

            If targetBase = 8 Then
                result = value
            End If

            If targetBase = 10 Then
                ' Octal "17" parses to 15 and comes back as "15".
                result = Convert.ToInt32(value, 8)
            End If

            If targetBase = 16 Then
                Dim number As Integer = Convert.ToInt32(value, 8)
                result = Convert.ToString(number, 16)
            End If
        End If

        If sourceBase = 10 Then
            If targetBase = 2 Then
                ' Visual Basic's implicit String-to-Integer conversion does the parsing here, so
                ' non-numeric text throws instead of yielding "0".
                Dim number As Integer = value
                ' Negative numbers come out in two's complement, so -1 becomes 32 ones.
                result = Convert.ToString(number, 2)
            End If

            If targetBase = 8 Then
                Dim number As Integer = value
                result = Convert.ToString(number, 8)
            End If

            If targetBase = 10 Then
                result = value
            End If

            If targetBase = 16 Then
                Dim number As Integer = value
                result = Convert.ToString(number, 16)
            End If
        End If

        If sourceBase = 16 Then
            If targetBase = 2 Then
                Dim number As Integer = Convert.ToInt32(value, 16)
                result = Convert.ToString(number, 2)
            End If
            If targetBase = 8 Then
                Dim number As Integer = Convert.ToInt32(value, 16)
                result = Convert.ToString(number, 8)
            End If

            If targetBase = 10 Then
                ' Hex "FF" parses to 255 and comes back as "255".
                result = Convert.ToInt32(value, 16)
            End If

            If targetBase = 16 Then
                ' Same-base input comes back as given, with no validation and its letter case
                ' kept.
                result = value
            End If
        End If
        Return result
    End Function
End Class
