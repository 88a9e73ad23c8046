''' <summary>
''' Prints one password; exactly three arguments give minimum length, maximum length and symbol
''' flag.
''' </summary>
Module Program

    Sub Main(args As String())
        If args.Length = 3 Then
            Console.WriteLine(PwdGenerator.Generate(CInt(args(0)), CInt(args(1)), CBool(args(2))))
        Else
            Console.WriteLine(PwdGenerator.Generate())
        End If
    End Sub

End Module
