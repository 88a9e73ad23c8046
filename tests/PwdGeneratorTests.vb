''' <summary>
''' Checks the password generator with xUnit facts covering default length and character groups,
''' letters-and-digits output when symbols are off, lengths filled to the minimum and cut to the
''' maximum, rejection of bad lengths with exact messages, and no back-to-back repeated symbol.
''' </summary>
Public Class PwdGeneratorTests

    ''' <summary>
    ''' The default and repetition facts count a character as a symbol only if it appears in this
    ''' set.
    ''' </summary>
    Private Shared ReadOnly Symbols As String = "!@$*-._"

    <Fact>
    Public Sub Generate_WithDefaults_GivesTenCharactersOfEveryGroup()
        Dim pwd = PwdGenerator.Generate()
        Assert.Equal(10, pwd.Length)
        Assert.Contains(pwd, Function(c) Char.IsLower(c))
        Assert.Contains(pwd, Function(c) Char.IsUpper(c))
        Assert.Contains(pwd, Function(c) Char.IsDigit(c))
        Assert.Contains(pwd, Function(c) Symbols.Contains(c))
    End Sub

    <Fact>
    Public Sub Generate_WithoutSymbols_GivesOnlyLettersAndDigits()
        Dim pwd = PwdGenerator.Generate(50, 50, False)
        Assert.Equal(50, pwd.Length)
        Assert.All(pwd, Sub(c) Assert.True(Char.IsAsciiLetterOrDigit(c), pwd))
    End Sub

    <Fact>
    Public Sub Generate_FillsToMinimumAndTruncatesToMaximum()
        Assert.Equal(20, PwdGenerator.Generate(20, 40).Length)
        ' Minimum 4, maximum 6 still yields 6 characters, starting with a lowercase then an
        ' uppercase letter.
        Dim pwd = PwdGenerator.Generate(4, 6)
        Assert.Equal(6, pwd.Length)
        Assert.True(Char.IsAsciiLetterLower(pwd(0)), pwd)
        Assert.True(Char.IsAsciiLetterUpper(pwd(1)), pwd)
    End Sub

    <Fact>
    Public Sub Generate_RefusesBadLengths()
        Dim zero = Assert.Throws(Of ApplicationException)(Function() PwdGenerator.Generate(0, 10))
        Assert.Equal("Both Minimum length and Maximum length must be greater than zero.", zero.Message)
        Dim below = Assert.Throws(Of ApplicationException)(Function() PwdGenerator.Generate(8, 4))
        Assert.Equal("Maximum length must greater than or equal to Minimum length.", below.Message)
    End Sub

    <Fact>
    Public Sub Generate_NeverRepeatsTheLastSymbol()
        ' Filtering keeps symbols in order, so adjacent entries are consecutive symbols even where
        ' letters separated them.
        Dim used = PwdGenerator.Generate(400, 400).Where(Function(c) Symbols.Contains(c)).ToArray()
        Assert.True(used.Length > 1)
        For i = 1 To used.Length - 1
            Assert.NotEqual(used(i - 1), used(i))
        Next
    End Sub

End Class
