' Stand-in for the installer that the update server serves: it only leaves a trace beside itself and ends.
Module Installer

    Sub Main()

        ' Trace that the installer ran, in a .log file named after this program
        IO.File.AppendAllText(IO.Path.ChangeExtension(Reflection.Assembly.GetEntryAssembly().Location, "log"), "Installed " & Now.ToString & vbCrLf)

    End Sub

End Module
