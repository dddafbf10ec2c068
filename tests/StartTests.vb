Imports System.Threading

''' <summary>
''' Starts the built program under mono with a Hebrew locale and passes once a window named
''' LoginForm appears in the X window tree.
''' </summary>
Public Class StartTests
    ''' <summary>The program as built, in its own output folder.</summary>
    Public Shared ReadOnly Property AppExe As String
        Get
            ' Takes the name of the folder above the test output folder and reuses it as the build
            ' folder in the program's path.
            Dim cfg = New DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory).Parent.Name
            Return Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "src", "bin", cfg, "net48", "App.exe"))
        End Get
    End Property

    Private Shared Function WindowTitles() As String
        Dim psi As New ProcessStartInfo("xwininfo", "-root -tree") With {.UseShellExecute = False, .RedirectStandardOutput = True}
        Using p = Process.Start(psi)
            Return p.StandardOutput.ReadToEnd()
        End Using
    End Function

    <Fact>
    Public Sub StartShowsTheLoginWindow()
        Dim psi As New ProcessStartInfo("mono", """" & AppExe & """") With {.UseShellExecute = False}
        psi.EnvironmentVariables("LANG") = "he_IL.UTF-8"
        Using p = Process.Start(psi)
            Dim found = False
            ' Polls up to 60 times every 500 ms (about 30 seconds) and stops early if the program
            ' exits.
            For i = 1 To 60
                Thread.Sleep(500)
                ' The surrounding quotes match xwininfo's quoted window name exactly, not longer
                ' names that contain it.
                found = WindowTitles().Contains("""LoginForm""")
                If found OrElse p.HasExited Then Exit For
            Next
            ' Kills the program so it does not outlive the test.
            If Not p.HasExited Then p.Kill()
            Assert.True(found)
        End Using
    End Sub
End Class
