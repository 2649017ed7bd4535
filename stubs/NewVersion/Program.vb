' Stand-in for the main software's next setup, which the updater downloads and starts and which can't be
' had here: the update server serves it at Release/UPDATE/UPDATE_VERSION.exe, and it only shows that it ran.
Module Program
    Sub Main()
        Console.WriteLine("New version started")
    End Sub
End Module
