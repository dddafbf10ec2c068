' Stand-in for Microsoft Word's interop assembly (Microsoft.Office.Interop.Word), which no registry
' serves and whose Word is not on this machine. Own code written from the program's calls
' (LegacyDocConverter): New Application, Documents.Open, Document.Convert / SaveAs / Close,
' Application.Quit and WdSaveFormat.wdFormatXMLDocument. SaveAs hands the document to LibreOffice
' run headless (soffice --convert-to docx, soffice found on PATH) and moves the result to the name
' asked for. Each Application has its own LibreOffice profile folder, removed by Quit, so a
' conversion works while another LibreOffice (e.g. a Writer window) is open.
Imports System.Diagnostics
Imports System.IO

Namespace Microsoft.Office.Interop.Word

    Public Enum WdSaveFormat
        wdFormatXMLDocument = 12
    End Enum

    Public Class Application
        Private ReadOnly _documents As Documents
        Friend ReadOnly ProfileFolder As String = Path.Combine(Path.GetTempPath(), "word-standin-" & Guid.NewGuid().ToString("N"))

        Public Sub New()
            _documents = New Documents(Me)
        End Sub

        Public ReadOnly Property Documents As Documents
            Get
                Return _documents
            End Get
        End Property

        Public Sub Quit()
            If Directory.Exists(ProfileFolder) Then Directory.Delete(ProfileFolder, True)
        End Sub
    End Class

    Public Class Documents
        Private ReadOnly _application As Application

        Friend Sub New(ByVal application As Application)
            _application = application
        End Sub

        ''' <summary>Throws FileNotFoundException when the file is missing, as Word fails then.</summary>
        Public Function Open(ByVal FileName As Object) As Document
            Dim sourcePath As String = Path.GetFullPath(CStr(FileName))
            If Not File.Exists(sourcePath) Then Throw New FileNotFoundException("No document to open", sourcePath)
            Return New Document(_application, sourcePath)
        End Function
    End Class

    Public Class Document
        Private ReadOnly _application As Application
        Private ReadOnly _sourcePath As String
        ' How long one conversion may take before LibreOffice is stopped.
        Private Const ConvertTimeoutMs As Integer = 180000

        Friend Sub New(ByVal application As Application, ByVal sourcePath As String)
            _application = application
            _sourcePath = sourcePath
        End Sub

        ''' <summary>
        ''' Word leaves compatibility mode here. LibreOffice writes a current .docx whatever it read,
        ''' so there is nothing to do before SaveAs.
        ''' </summary>
        Public Sub Convert()
        End Sub

        ''' <summary>
        ''' Writes the document to FileName as .docx (the only format the program asks for),
        ''' replacing a file already there. Throws when LibreOffice gives no result.
        ''' </summary>
        Public Sub SaveAs(ByVal FileName As Object, Optional ByVal FileFormat As Object = Nothing)
            If FileFormat IsNot Nothing AndAlso CInt(FileFormat) <> WdSaveFormat.wdFormatXMLDocument Then
                Throw New NotSupportedException("Only wdFormatXMLDocument (.docx) is supported, not " & CStr(FileFormat))
            End If
            Dim targetPath As String = Path.GetFullPath(CStr(FileName))
            Dim outFolder As String = Path.Combine(Path.GetTempPath(), "word-standin-out-" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(outFolder)
            Try
                Dim startInfo As New ProcessStartInfo("soffice", "-env:UserInstallation=" & New Uri(_application.ProfileFolder).AbsoluteUri &
                    " --headless --convert-to docx --outdir " & Quote(outFolder) & " " & Quote(_sourcePath))
                startInfo.UseShellExecute = False
                startInfo.CreateNoWindow = True
                startInfo.RedirectStandardOutput = True
                startInfo.RedirectStandardError = True
                Dim messages As String
                Using office As Process = Process.Start(startInfo)
                    Dim outputText = office.StandardOutput.ReadToEndAsync()
                    Dim errorText = office.StandardError.ReadToEndAsync()
                    If Not office.WaitForExit(ConvertTimeoutMs) Then
                        office.Kill()
                        Throw New TimeoutException("LibreOffice did not finish converting " & _sourcePath)
                    End If
                    messages = outputText.Result & errorText.Result
                End Using
                Dim produced As String = Path.Combine(outFolder, Path.GetFileNameWithoutExtension(_sourcePath) & ".docx")
                If Not File.Exists(produced) Then Throw New IOException("LibreOffice did not convert " & _sourcePath & ": " & messages.Trim())
                If File.Exists(targetPath) Then File.Delete(targetPath)
                File.Move(produced, targetPath)
            Finally
                Directory.Delete(outFolder, True)
            End Try
        End Sub

        ''' <summary>Nothing is held open between calls, so there is nothing to release.</summary>
        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing)
        End Sub

        Private Shared Function Quote(ByVal value As String) As String
            Return """" & value & """"
        End Function
    End Class

End Namespace
