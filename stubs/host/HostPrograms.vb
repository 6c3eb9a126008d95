' Stand-ins for the Windows host programs regedit and explorer, which Mono lacks. The scripts in
' stubs/path/ start this program with the name they were called by as the first argument.
Module HostPrograms
    Sub Main(ByVal args() As String)
        Dim rest() As String = args.Skip(1).ToArray
        If args(0) = "explorer" Then
            Explorer.Run(rest)
        Else
            Regedit.Run(rest)
        End If
    End Sub
End Module
