' Stand-in for the installer that the update server serves (built as setup.exe into the stand-in
' update feed). Updater.UpdateSoftware downloads it into the temp folder and starts it: it installs
' nothing, and notes in the temp folder, where installers keep their logs, that it was started.
Module Program
    Sub Main()
        Dim message As String = "Stand-in installer started from " & Reflection.Assembly.GetEntryAssembly().Location & "; nothing was installed."
        IO.File.AppendAllText(IO.Path.Combine(IO.Path.GetTempPath(), "SaveasEPUB-setup.log"), message & Environment.NewLine)
        Console.WriteLine(message)
    End Sub
End Module
