'Stand-in for FareScanner, the program being updated: it only says that it started, and from where.
Module Program
    Sub Main()
        Console.WriteLine("FareScanner started in " & AppDomain.CurrentDomain.BaseDirectory)
    End Sub
End Module
