''' <summary>
''' Enables visual styles, sets blnComArg when the only argument is "/auto", shows frmMain, then
''' runs a message loop tied to no form.
''' </summary>
Module SubMain
    Public blnComArg As Boolean = False
    Sub Main(ByVal comArg() As String)
        Application.EnableVisualStyles()
        If comArg.Length = 1 AndAlso comArg(0).ToLower = "/auto" Then
            blnComArg = True
        End If
        Dim F As New frmMain
        F.Show()
        Application.Run()

    End Sub
End Module
