' Stand-in for the printer (a device): each printed document is written as a PDF copy with a unique
' name into the folder named by CALLERA_PRINT_DIR, by default <program folder>/Printed. Also the
' small helpers the stand-in uses to run outside programs.

Imports System.Diagnostics

Namespace DevExpress
    Friend Module Printer
        Private ReadOnly _lock As New Object

        Friend ReadOnly Property Folder As String
            Get
                Dim dir = Environment.GetEnvironmentVariable("CALLERA_PRINT_DIR")
                If String.IsNullOrEmpty(dir) Then dir = IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Printed")
                Return dir
            End Get
        End Property

        ''' <summary>Prints a PDF file; returns the path of the printed copy.</summary>
        Friend Function PrintPdf(pdfPath As String) As String
            If String.IsNullOrEmpty(pdfPath) Then Throw New InvalidOperationException("No document to print.")
            pdfPath = NativePath(pdfPath)
            If Not IO.File.Exists(pdfPath) Then Throw New IO.FileNotFoundException("Document to print not found.", pdfPath)
            SyncLock _lock
                IO.Directory.CreateDirectory(Folder)
                Dim baseName = IO.Path.GetFileNameWithoutExtension(pdfPath) & "_" & Date.Now.ToString("yyyyMMdd-HHmmss")
                Dim target = IO.Path.Combine(Folder, baseName & ".pdf")
                Dim n = 1
                While IO.File.Exists(target)
                    n += 1
                    target = IO.Path.Combine(Folder, baseName & "_" & n & ".pdf")
                End While
                IO.File.Copy(pdfPath, target)
                Return target
            End SyncLock
        End Function
    End Module

    ''' <summary>Helpers for handing work on to outside programs (pdftoppm, LibreOffice).</summary>
    Friend Module Tools
        ''' <summary>Windows-style paths ("C:\x\y.pdf" parts with backslashes) made usable for other programs here.</summary>
        Friend Function NativePath(path As String) As String
            If path Is Nothing OrElse IO.Path.DirectorySeparatorChar = "\"c Then Return path
            Return path.Replace("\"c, "/"c)
        End Function

        ''' <summary>Runs a program and waits for it; throws with its error output when it fails.</summary>
        Friend Sub RunTool(fileName As String, arguments As String, timeoutMs As Integer)
            Dim psi As New ProcessStartInfo(fileName, arguments) With {
                .UseShellExecute = False, .CreateNoWindow = True,
                .RedirectStandardError = True, .RedirectStandardOutput = True}
            Using p = Process.Start(psi)
                Dim errTask = p.StandardError.ReadToEndAsync()
                Dim outTask = p.StandardOutput.ReadToEndAsync()
                If Not p.WaitForExit(timeoutMs) Then
                    Try
                        p.Kill()
                    Catch
                    End Try
                    Throw New TimeoutException(fileName & " did not finish in time.")
                End If
                p.WaitForExit()
                If p.ExitCode <> 0 Then Throw New InvalidOperationException(fileName & " failed (" & p.ExitCode & "): " & errTask.Result & outTask.Result)
            End Using
        End Sub

        Friend Function NewTempFolder(prefix As String) As String
            Dim dir = IO.Path.Combine(IO.Path.GetTempPath(), prefix & "-" & Guid.NewGuid().ToString("N"))
            IO.Directory.CreateDirectory(dir)
            Return dir
        End Function

        Friend Sub DeleteFolder(dir As String)
            Try
                If IO.Directory.Exists(dir) Then IO.Directory.Delete(dir, True)
            Catch
            End Try
        End Sub
    End Module
End Namespace
