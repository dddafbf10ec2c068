' Adds a case record from a small form. On load, three combo boxes are bound: a fixed group-type
' list and two lookup dictionaries from CourtDocumentHub, which must be loaded first. On save, the
' user's permission level is checked. An identifier string is then built from one of two input
' modes. It is inserted into CaseIdentification only if it is absent, and the main form's case
' grid is then reloaded.
Imports System.Data.OleDb
Namespace CalleRa
Public Class XtraForm4

    Private Sub XtraForm4_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Keys 1 and 2 become the group-type segment of identifiers built in the first input mode.
        Dim items = New Dictionary(Of Short, String) From {
            {1, "תיק בית משפט"},
            {2, "תיק תעבורה"}
            }
        ' Binding a dictionary makes each item a KeyValuePair, which is why Value is shown and Key
        ' is the value member.
        Me.CboGroupType.DataSource = New BindingSource(items, Nothing)
        Me.CboGroupType.DisplayMember = "Value"
        Me.CboGroupType.ValueMember = "Key"

        ' Must run before the next two bindings, which read the dictionaries this call fills.
        CourtDocumentHub.LoadLookupTablesFromXml()
        Me.CboOldCourt.DataSource = New BindingSource(CourtDocumentHub.PreviousCourtNames, Nothing)
        Me.CboOldCourt.DisplayMember = "Value"
        Me.CboOldCourt.ValueMember = "Key"


        Me.CboTikType.DataSource = New BindingSource(CourtDocumentHub.PreviousCaseTypeNames, Nothing)
        Me.CboTikType.DisplayMember = "Value"
        Me.CboTikType.ValueMember = "Key"

    End Sub

    Private Sub btnSaveNewTikNum_Click(sender As Object, e As EventArgs) Handles btnSaveNewTikNum.Click
        ' CurrentStep 1 or lower may not add cases; step 2 is capped at 10 cases below; higher
        ' steps have no cap.
        If CourtDocumentHub.CurrentStep <= 1 Then
            MessageBox.Show("אינך מורשה להוספת תיקים למערכת, להרחבת ההרשאות נא פנה להוצאה")
            Exit Sub
        End If
        Dim Gv As DevExpress.XtraGrid.Views.Grid.GridView = CType(CourtDocumentHub.MainForm.GridControl1.FocusedView, DevExpress.XtraGrid.Views.Grid.GridView)
        ' Counts the data rows of whichever view of the main grid has focus.
        Dim anz As Integer = Gv.DataRowCount
        If anz >= 10 And CourtDocumentHub.CurrentStep <= 2 Then
            MessageBox.Show("הינך מוגבל ל- 10 תיקים בלבד, להרחבת ההרשאות נא פנה להוצאה")
            Exit Sub
        End If
        Try
            Dim caseIdentifier As String = BuildCaseIdentifier()
            ' An empty identifier means validation failed, and BuildCaseIdentifier has already
            ' shown the reason.
            If Not caseIdentifier = "" Then
                ' Only result 1 refreshes the grid; a duplicate (2) and a failure (0) both show
                ' the same "not added" message.
                If CreateNewCase(caseIdentifier) = 1 Then
                    CourtDocumentHub.MainForm.LoadCaseGrid()
                    CourtDocumentHub.MainForm.GridControl1.Refresh()
                    CourtDocumentHub.MainForm.GridView1.RefreshData()
                    MessageBox.Show("נוסף תיק למערכת שמספרו : " & caseIdentifier)
                Else
                    MessageBox.Show("לא נוסף תיק למערכת")

                End If
            End If
        Catch ex As Exception
            CourtDocumentHub.LogError(ex, "")
        End Try
    End Sub

    ''' <summary>
    ''' Returns a dash-joined identifier, or "" after telling the user what is wrong.
    ''' </summary>
    Private Function BuildCaseIdentifier() As String

        Try
            ' First mode takes input as number-month-year, with the number at least 1, the month 1
            ' to 12, and the year from 1950 to the current year.
            If RadioButton1.Checked = True Then
                Dim Output As String = "1"
                ' SelectedItem is the bound KeyValuePair, read late-bound; nothing selected throws
                ' and lands in the catch below.
                Dim GroupTypekey As Short = Me.CboGroupType.SelectedItem.key
                Output = Output & "-" & GroupTypekey
                ' UBound of 2 means exactly three dash-separated parts.
                Dim CaseNum() As String = Split(Me.TxtNewNum.Text, "-", -1, CompareMethod.Text)
                If Not UBound(CaseNum) = 2 Then
                    MessageBox.Show("מספר תיק חייב להיות כתוב לפי שנה-חודש-מספר")
                    Return ""
                End If
                ' Non-numeric parts make the Convert calls throw, which ends in the generic format
                ' message.
                If Convert.ToInt32(CaseNum(0)) < 1 Then
                    MessageBox.Show("מספר התיק חייב להיום גדול מאפס")
                    Return ""
                End If

                If Convert.ToInt16(CaseNum(1)) < 1 Or Convert.ToInt16(CaseNum(1)) > 12 Then
                    MessageBox.Show("החודש חייב להיות מספר בין 1 ל- 12")
                    Return ""
                End If

                If Convert.ToInt16(CaseNum(2)) < 1950 Or Convert.ToInt16(CaseNum(2)) > Year(Date.Today) Then
                    MessageBox.Show("השנה חייב להיות מספר בין 1950 לשנה הנוכחית")
                    Return ""
                End If

                ' Example: input 15-3-2020 with group key 2 yields 1-2-15-03-2020, since the month
                ' is padded to two digits.
                Output = Output & "-" & CaseNum(0) & "-" & Format(Convert.ToInt16(CaseNum(1)), "00")

                If Convert.ToInt16(CaseNum(2)) > 1901 Then
                    Output = Output & "-" & CaseNum(2)
                ElseIf Convert.ToInt16(CaseNum(2)) > 51 Then
                    Output = Output & "-" & Format(1900 + Convert.ToInt16(CaseNum(2)), "0000")
                Else
                    Output = Output & "-" & Format(2000 + Convert.ToInt16(CaseNum(2)), "0000")
                End If
                Return Output
            Else
                ' Second mode needs a court and a case type with keys above zero, plus input as
                ' number-year.
                Dim CourtKey As Short = Me.CboOldCourt.SelectedItem.key
                If Not CourtKey > 0 Then
                    MessageBox.Show("חובה לבחור את בית המשפט המתאים")
                    Return ""
                End If
                Dim TypeKey As Short = Me.CboTikType.SelectedItem.key
                If Not TypeKey > 0 Then
                    MessageBox.Show("חובה לבחור את סוג התיק המתאים")
                    Return ""
                End If

                ' UBound of 1 means exactly two parts.
                Dim CaseNum() As String = Split(Me.TxtOldNum.Text, "-", -1, CompareMethod.Text)
                If Not UBound(CaseNum) = 1 Then
                    MessageBox.Show("מספר תיק חייב להיות כתוב לפי שנה-מספר")
                    Return ""
                End If
                Dim Output As String = "2"
                Output = Output & "-" & CourtKey
                Output = Output & "-" & TypeKey
                ' The number part is appended as typed, without a numeric check.
                Output = Output & "-" & CaseNum(0)
                ' Years above 1901 are kept as typed, 52 to 1901 get 1900 added, and the rest get
                ' 2000 added. With court 3 and type 4, input 7-98 gives 2-3-4-7-1998 and 7-05
                ' gives 2-3-4-7-2005.
                If Convert.ToInt16(CaseNum(1)) > 1901 Then
                    Output = Output & "-" & CaseNum(1)
                ElseIf Convert.ToInt16(CaseNum(1)) > 51 Then
                    Output = Output & "-" & Format(1900 + Convert.ToInt16(CaseNum(1)), "0000")
                Else
                    Output = Output & "-" & Format(2000 + Convert.ToInt16(CaseNum(1)), "0000")
                End If
                Return Output
            End If


        Catch ex As Exception
            ' Any exception in either mode, including an empty selection, returns "" so the caller
            ' adds nothing.
            MessageBox.Show("פורמט מספר התיק שגוי, נא לתקן")
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Returns 1 when the case is inserted, 2 when the identifier already exists, and 0 when there
    ''' is no connection, the lookup throws or the insert fails or writes no row.
    ''' </summary>
    Private Function CreateNewCase(ByVal CaseDisplayIdentifier As String) As Integer
        Dim message As String = ""
        Try
            If Not CourtDocumentHub.EnsureNetDataConnection() Then
                MessageBox.Show("אין קישוריות לבסיס הנתונים")
                Return 0
            End If
            Dim DateTime1901 As Date = New Date(1901, 1, 1)
            Dim NonExistingDate As Boolean = False
            ' Single quotes are doubled so the identifier stays one string literal in the lookup.
            Dim a As OleDb.OleDbDataReader = CourtDocumentHub.ExecuteReaderQuery("SELECT * FROM CaseIdentification WHERE [CaseDisplayIdentifier]='" & Replace(CaseDisplayIdentifier, "'", "''") & "'")
            ' No matching row means the identifier is new and may be inserted; otherwise the
            ' function reports 2.
            If a.HasRows = False Then
                ' The insert runs on the same connection, so the lookup reader is closed first.
                CourtDocumentHub.CloseObject(a)
                Dim sqlcommand2 As OleDbCommand = New OleDbCommand
                sqlcommand2.CommandType = CommandType.Text
                sqlcommand2.Connection = CourtDocumentHub.NetDataConnection
                ' OleDb binds parameters by position, so they are added in the same order as the
                ' columns in both insert texts.
                sqlcommand2.Parameters.Add("@CaseDisplayIdentifier", OleDbType.VarChar).Value = CaseDisplayIdentifier
                sqlcommand2.Parameters.Add("@CaseStatusName", OleDbType.VarChar).Value = IIf(radOpen.Checked, "פתוח", "סגור")
                ' The insert text uses ? placeholders on one backend and named ones on the other,
                ' over the same two parameters.
                If CourtDocumentHub.UseSqlServer Then
                    sqlcommand2.CommandText = "insert into [CaseIdentification] (CaseDisplayIdentifier, CaseStatusName) Values (?, ?)"
                Else
                    sqlcommand2.CommandText = "insert into [CaseIdentification] ([CaseDisplayIdentifier], [CaseStatusName]) Values (@CaseDisplayIdentifier, @CaseStatusName)"
                End If
                Try
                    ' ExecuteNonQuery returns the affected row count, so zero means nothing was
                    ' written.
                    Dim i As Integer = sqlcommand2.ExecuteNonQuery()
                    If i <= 0 Then
                        MessageBox.Show("לא עודכנו נתונים לבסיס הנתונים")
                        Return 0
                    End If
                Catch msg As Exception
                    CourtDocumentHub.LogError(msg, "")
                    Return 0
                End Try
                sqlcommand2 = Nothing
                CreateNewCase = 1
            Else
                CreateNewCase = 2
            End If
            ' On the duplicate path, this is where the lookup reader gets closed.
            CourtDocumentHub.CloseObject(a)
        Catch msg As Exception
            CourtDocumentHub.LogError(msg, "")
            Return 0
        End Try

    End Function

End Class
End Namespace
