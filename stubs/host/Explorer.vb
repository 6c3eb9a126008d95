' Stand-in for explorer: prints the file it was asked to select ("/e, /select, FILE").
Module Explorer
    Sub Run(ByVal args() As String)
        Dim strArgs As String = String.Join(" ", args)
        Dim intSelect As Integer = strArgs.IndexOf("/select,")
        If intSelect >= 0 Then strArgs = strArgs.Substring(intSelect + "/select,".Length)
        Console.WriteLine("explorer: " & strArgs.Trim)
    End Sub
End Module
