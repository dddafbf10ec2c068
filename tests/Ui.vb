Imports System.Reflection
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Test helpers: a fresh program folder for each test, and answers to the message boxes the
''' program shows (their texts are kept in Shown).
''' </summary>
Friend Module Ui
    Public Shown As New List(Of String)
    Public Answers As New Queue(Of DialogResult)
    Private WithEvents _timer As Timer

    ''' <summary>Copies the databases and Pub files of the build into a new folder and makes it AppDirectory.</summary>
    Public Function NewAppDirectory() As String
        Dim dir = Path.Combine(Path.GetTempPath(), "callera-test-" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(Path.Combine(dir, "Pub"))
        For Each f In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.mdb")
            File.Copy(f, Path.Combine(dir, Path.GetFileName(f)))
        Next
        For Each f In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Pub"))
            File.Copy(f, Path.Combine(dir, "Pub", Path.GetFileName(f)))
        Next
        CloseConnections()
        CourtDocumentHub.AppDirectory = dir
        Return dir
    End Function

    Public Sub CloseConnections()
        For Each c In {CourtDocumentHub.NetDataConnection, CourtDocumentHub.MdocsConnection, CourtDocumentHub.OfficeConnection, CourtDocumentHub.PalaceConnection}
            If c IsNot Nothing Then c.Close()
        Next
        CourtDocumentHub.NetDataConnection = Nothing
        CourtDocumentHub.MdocsConnection = Nothing
        CourtDocumentHub.OfficeConnection = Nothing
        CourtDocumentHub.PalaceConnection = Nothing
    End Sub

    ''' <summary>Runs action; each message box it shows is answered from Answers (OK when empty).</summary>
    Public Sub WithDialogs(action As Action, ParamArray replies As DialogResult())
        Shown.Clear()
        Answers = New Queue(Of DialogResult)(replies)
        _timer = New Timer With {.Interval = 50}
        _timer.Start()
        Try
            action()
        Finally
            _timer.Stop()
        End Try
    End Sub

    Private Sub Tick(sender As Object, e As EventArgs) Handles _timer.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form).ToList()
            If f.GetType().Name = "MessageBoxForm" AndAlso f.Visible Then
                Shown.Add(CStr(f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(f)))
                f.DialogResult = If(Answers.Count > 0, Answers.Dequeue(), DialogResult.OK)
            End If
        Next
    End Sub

    ''' <summary>Calls a private handler of a form by name.</summary>
    Public Function Invoke(target As Object, name As String, ParamArray args As Object()) As Object
        Return target.GetType().GetMethod(name, BindingFlags.NonPublic Or BindingFlags.Public Or BindingFlags.Instance).Invoke(target, args)
    End Function
End Module
