' Stand-in for the updater that the form's Check for Updates starts. The real updater asks an update
' server, which can't be had here: this one only says how it was started and that no update server
' is reachable, and ends when that message is closed.
Module Updater

    Sub Main(ByVal Args() As String)
        MsgBox("Started with: " & String.Join(" ", Args) & vbCrLf & vbCrLf &
               "No update server is reachable here, so no update can be looked for.",
               MsgBoxStyle.Information, "Exp_Paychex_Preview_Updater")
    End Sub

End Module
