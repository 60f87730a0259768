Imports madly_number_system

Public Class NumberConverterTests

    ''' <summary>
    ''' The first four cases carry 255 round bases 2, 10, 8 and 16, and "FF" shows upper-case digits
    ''' are read while hex output comes back lower-case.
    ''' </summary>
    <Theory>
    <InlineData("11111111", 2, 16, "ff")>
    <InlineData("255", 10, 2, "11111111")>
    <InlineData("377", 8, 10, "255")>
    <InlineData("FF", 16, 8, "377")>
    <InlineData("11111111111111111111111111111111", 2, 8, "37777777777")>
    <InlineData("11111111111111111111111111111111", 2, 16, "ffffffff")>
    Public Sub ConvertsAmongBases(value As String, fromBase As Integer, toBase As Integer, expected As String)
        Assert.Equal(expected, CStr(New NumberConverter().ConvertBase(value, fromBase, toBase)))
    End Sub

    <Fact>
    Public Sub SameBaseReturnsInputUntouched()
        ' "1z" is not a decimal number, so this passes only if equal bases skip parsing entirely.
        Assert.Equal("1z", CStr(New NumberConverter().ConvertBase("1z", 10, 10)))
    End Sub

    <Fact>
    Public Sub UnknownBaseGivesZero()
        ' Base 3 gives "0" rather than an exception.
        Assert.Equal("0", CStr(New NumberConverter().ConvertBase("12", 3, 10)))
    End Sub

    <Fact>
    Public Sub InvalidDigitThrows()
        ' "2" is not a binary digit; ThrowsAny also accepts subclasses of FormatException.
        Assert.ThrowsAny(Of FormatException)(Function() New NumberConverter().ConvertBase("12", 2, 10))
    End Sub

End Class
