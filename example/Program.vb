' The host's part, as the host would do it: create the add-in and run its command once.
Module Program
    Sub Main()
        Try
            Console.WriteLine("Run returned " & New MacroPgLetter.Main().Run(0).ToString())
        Catch ex As Exception
            Console.WriteLine("Run threw: " & ex.Message)
        End Try
    End Sub
End Module
