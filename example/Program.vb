Module Program
    Sub Main(args As String())
        Console.WriteLine("ok")
    End Sub
End Module
