' Fills the case tree on this form for one case identifier: it checks the data connection, reads
' the case's last-import status, then clears and refills eight fixed group nodes from one query
' each (sittings, parties, documents, decisions, entity records, activities, pleas and protocols).
' The group nodes live in form fields, are created once and are reused on later calls, so only
' their children are rebuilt. TreeList1.Tag holds the identifier now shown and lets repeat calls
' skip reloading. Document-like rows get a DocumentPath that is filled only when a matching PDF
' exists under the application's DOCS\NETM folder.
Imports DevExpress.Utils.Menu
Imports DevExpress.XtraBars
Imports DevExpress.XtraEditors
Imports DevExpress.XtraTreeList.Nodes
Imports System.IO
Imports System.Data.OleDb
Imports AngleSharp.Text
Imports DevExpress.Data.Helpers
Imports DevExpress.XtraEditors.Repository
Imports CertificateBinding

Namespace CalleRa
Partial Public Class XtraForm1
    Inherits XtraForm

    ''' <summary>
    ''' Rebuilds the tree for mCaseDisplayIdentifier unless that identifier is already shown;
    ''' ByForce = True reloads it anyway. Every error is logged rather than raised to the caller.
    ''' </summary>
    Public Sub InitTree(mCaseDisplayIdentifier As String, Optional ByForce As Boolean = False)


        Dim mNetmTikNum As String
        Dim ItemText As String
        Dim sittingTypeName As String
        Dim SittingStatusName As String
        Dim roleName As String
        Dim StatusString As String
        Dim partyAlias As String

        ' Holds the leaf node being built; each loop below reuses it for one row at a time.
        Dim mChildNode As TreeListNode = Nothing
        ' Reused for each query in turn; every block closes it through CloseObject before the next
        ' query is assigned, and the outer Catch closes whichever reader was open when an error
        ' hit.
        Dim ReadTable As OleDbDataReader = Nothing

        Try

            ' Without a connection the method returns before the Tag changes, so the tree keeps
            ' showing the previous case.
            If Not CourtDocumentHub.EnsureNetDataConnection() Then
                Exit Sub
            End If

            ' Doubling each single quote keeps the identifier inside the quoted SQL literal, so
            ' O'Neil is sent as O''Neil. Only the queries use this form; the Tag, the label and
            ' the file paths use the raw identifier.
            Dim SqlCaseIdentifier As String = Replace(mCaseDisplayIdentifier, "'", "''")

            ' Calling InitTree("A17") twice returns at once on the second call, because the Tag
            ' already equals "A17", unless ByForce is True.
            If TreeList1.Tag <> mCaseDisplayIdentifier Or ByForce = True Then
                ' The Tag is set before any data is loaded. If a later step throws, the Catch
                ' below clears it, so a repeat call for the same identifier fills the tree again.
                TreeList1.Tag = mCaseDisplayIdentifier
                LTikNum.Tag = mCaseDisplayIdentifier
                ' The label shows this lookup's result, or the identifier itself when the lookup
                ' returns an empty string.
                mNetmTikNum = GetNetMTikTeur(mCaseDisplayIdentifier)
                If mNetmTikNum = "" Then
                    mNetmTikNum = mCaseDisplayIdentifier
                End If
                ' Only the first row of CaseIdentification is read; with no rows the status text
                ' is not set at all.
                Dim caseReader As OleDbDataReader =
                        CourtDocumentHub.ExecuteReaderQuery("SELECT * FROM CaseIdentification WHERE [CaseDisplayIdentifier]='" &
                                                   SqlCaseIdentifier & "'")

                If caseReader.HasRows Then
                    caseReader.Read()
                    ' A null LastImport gives the same no-data label as a very old date.
                    If IsDBNull(caseReader.GetValue(caseReader.GetOrdinal("LastImport"))) Then
                        StatusString = "עדכון אחרון מיום : אין נתון"

                    Else

                        ' Any import date before 1 Jan 2000 counts as missing, so a LastImport of
                        ' 30-12-1899 produces the no-data label rather than that date.
                        If (CType(caseReader.GetValue(caseReader.GetOrdinal("LastImport")), Date)) < DateSerial(2000, 1, 1) Then
                            StatusString = "עדכון אחרון מיום : אין נתון"
                        Else
                            ' The date is joined as the Date value's default string form, so its
                            ' layout follows the current culture.
                            StatusString = "עדכון אחרון מיום : " & caseReader.GetValue(caseReader.GetOrdinal("LastImport"))
                        End If


                    End If
                End If
                ' The case reader is closed before the tree is touched.
                CourtDocumentHub.CloseObject(caseReader)
                LTikNum.Text = mNetmTikNum
            Else
                Exit Sub
            End If

            Try
                ' A non-empty tree means the group nodes exist from an earlier call, so only their
                ' children are removed; on the first call the image list is attached instead.
                If TreeList1.Nodes.Count > 0 Then
                    Try
                        ' BeginDelete and EndDelete wrap all removals into one batch.
                        TreeList1.BeginDelete()

                        ' Children are removed from the last index down, because each removal
                        ' shifts later children one place left and a forward loop would skip every
                        ' other node.
                        For i As Integer = _hearingsNode.Nodes.Count - 1 To 0 Step -1
                            _hearingsNode.Nodes(i).Remove()
                        Next
                        For i As Integer = _partiesNode.Nodes.Count - 1 To 0 Step -1
                            _partiesNode.Nodes(i).Remove()
                        Next
                        For i As Integer = _pleadingsNode.Nodes.Count - 1 To 0 Step -1
                            _pleadingsNode.Nodes(i).Remove()
                        Next
                        For i As Integer = _documentsByDayNode.Nodes.Count - 1 To 0 Step -1
                            _documentsByDayNode.Nodes(i).Remove()
                        Next
                        For i As Integer = _decisionsNode.Nodes.Count - 1 To 0 Step -1
                            _decisionsNode.Nodes(i).Remove()
                        Next
                        For i As Integer = _proceedingsNode.Nodes.Count - 1 To 0 Step -1
                            _proceedingsNode.Nodes(i).Remove()
                        Next
                        For i As Integer = _activitiesNode.Nodes.Count - 1 To 0 Step -1
                            _activitiesNode.Nodes(i).Remove()
                        Next
                        For i As Integer = _protocolsNode.Nodes.Count - 1 To 0 Step -1
                            _protocolsNode.Nodes(i).Remove()
                        Next
                        TreeList1.EndDelete()
                    Catch ex As Exception
                        ' A failure while clearing is logged and filling still goes on.
                        CourtDocumentHub.LogError(ex, "")
                    End Try

                Else
                    TreeList1.SelectImageList = ImageList1
                End If
            Catch ex As Exception
                CourtDocumentHub.LogError(ex, "")
            End Try

            ' The order of these AppendNode calls fixes the display order of the groups. The fill
            ' order below differs: pleadings (_pleadingsNode) are loaded after activities but still
            ' appear third. Group nodes use image index 3.
            If _hearingsNode Is Nothing Then
                ' Each group node is created only while its field is Nothing, so later calls reuse
                ' the same node object and the eight groups keep their first position.
                _hearingsNode = TreeList1.AppendNode(vbObject, 9)
                _hearingsNode.ImageIndex = 3
                _hearingsNode.SelectImageIndex = 3
                _hearingsNode.SetValue("name", "מועדי דיונים")
            End If

            If _partiesNode Is Nothing Then
                _partiesNode = TreeList1.AppendNode(vbObject, 9)
                _partiesNode.ImageIndex = 3
                _partiesNode.SelectImageIndex = 3
                _partiesNode.SetValue("name", "הצדדים בתיק")
            End If

            If _pleadingsNode Is Nothing Then
                _pleadingsNode = TreeList1.AppendNode(vbObject, 9)
                _pleadingsNode.ImageIndex = 3
                _pleadingsNode.SelectImageIndex = 3
                _pleadingsNode.SetValue("name", "כתבי טענות")
            End If

            If _documentsByDayNode Is Nothing Then
                _documentsByDayNode = TreeList1.AppendNode(vbObject, 9)
                _documentsByDayNode.ImageIndex = 3
                _documentsByDayNode.SelectImageIndex = 3
                _documentsByDayNode.SetValue("name", "מסמכי התיק - לפי יום הגשה")
            End If
            If _decisionsNode Is Nothing Then
                _decisionsNode = TreeList1.AppendNode(vbObject, 9)
                _decisionsNode.ImageIndex = 3
                _decisionsNode.SelectImageIndex = 3
                _decisionsNode.SetValue("name", "החלטות")
            End If

            If _proceedingsNode Is Nothing Then
                _proceedingsNode = TreeList1.AppendNode(vbObject, 9)
                _proceedingsNode.ImageIndex = 3
                _proceedingsNode.SelectImageIndex = 3
                _proceedingsNode.SetValue("name", "הליכים")
            End If

            If _activitiesNode Is Nothing Then
                _activitiesNode = TreeList1.AppendNode(vbObject, 9)
                _activitiesNode.ImageIndex = 3
                _activitiesNode.SelectImageIndex = 3
                _activitiesNode.SetValue("name", "פעילויות")
            End If
            If _protocolsNode Is Nothing Then
                _protocolsNode = TreeList1.AppendNode(vbObject, 9)
                _protocolsNode.ImageIndex = 3
                _protocolsNode.SelectImageIndex = 3
                _protocolsNode.SetValue("name", "פרוטוקולים")
            End If

            ' Sittings come newest first by date and then by time, and appear in that order under
            ' the hearings group.
            ReadTable =
                    CourtDocumentHub.ExecuteReaderQuery("SELECT * FROM Sitting WHERE [CaseDisplayIdentifier]='" & (SqlCaseIdentifier) & "' ORDER BY SittingDate Desc, SittingTime Desc")


            If ReadTable.HasRows Then

                Do While ReadTable.Read

                    ' Both IDs are turned into text through the lookup table; Convert.ToInt16
                    ' throws on a null ID, which ends the whole fill in the outer Catch.
                    sittingTypeName = CourtDocumentHub.LookupValueById("SittingType",
                                                                      Convert.ToInt16(
                                                                          ReadTable.GetValue(
                                                                              ReadTable.GetOrdinal(
                                                                                  "SittingTypeID"))), "SittingTypeID",
                                                                      "Description", False)
                    SittingStatusName = CourtDocumentHub.LookupValueById("SittingStatus",
                                                                       Convert.ToInt16(
                                                                           ReadTable.GetValue(
                                                                               ReadTable.GetOrdinal(
                                                                                   "SittingActivityStatusID"))),
                                                                       "StatusID", "StatusDescription", False)

                    ' Each sitting row becomes one leaf under the hearings group, and its label
                    ' joins date, time, judge, type and status with tab characters between them.
                    mChildNode = TreeList1.AppendNode(vbObject, _hearingsNode)
                    mChildNode.SetValue("name",
                                        "ביום:   " & Format(ReadTable.GetValue(ReadTable.GetOrdinal("SittingDate")),
                                                            "dd-MM-yyyy") & " בשעה : " &
                                        ReadTable.GetValue(ReadTable.GetOrdinal("SittingTime")) & vbTab &
                                        " בפני: " & ReadTable.GetValue(ReadTable.GetOrdinal("JudgeName")) &
                                        vbTab & " סוג הדיון:  " & sittingTypeName & vbTab & " סטטוס הדיון: " &
                                        SittingStatusName)
                    ' Leaf nodes that stand for sittings or parties use image 4 both normally and
                    ' when selected.
                    mChildNode.ImageIndex = 4
                    mChildNode.SelectImageIndex = 4

                    ' SittingPhase is "1" for a sitting dated today or later and "0" for an
                    ' earlier one; with today being 10-05, a sitting on 10-05 gets "1" and one on
                    ' 09-05 gets "0".
                    If (ReadTable.GetValue(ReadTable.GetOrdinal("SittingDate")) >= Today()) Then
                        mChildNode.SetValue("SittingPhase", "1")
                    Else

                        mChildNode.SetValue("SittingPhase", "0")

                    End If

                Loop

            End If
            CourtDocumentHub.CloseObject(ReadTable)


            ' Only party rows whose MotionID is 0 are loaded, ordered by party and then by party
            ' type.
            ReadTable =
                    CourtDocumentHub.ExecuteReaderQuery(
                        "SELECT * FROM Data WHERE [CaseDisplayIdentifier]='" & SqlCaseIdentifier & "' AND [MotionID]=" &
                        CStr(0) & " ORDER BY PartyID, PartyTypeID")
            If ReadTable.HasRows Then

                Do While ReadTable.Read
                    ' For LegalEntityTypeID 3 only LastName is shown; every other type shows
                    ' FirstName and LastName with a space between them.
                    Select Case Convert.ToInt16(ReadTable.GetValue(ReadTable.GetOrdinal("LegalEntityTypeID")))

                        Case 3

                            ItemText = ReadTable.GetValue(ReadTable.GetOrdinal("LastName"))

                        Case Else

                            ItemText = ReadTable.GetValue(ReadTable.GetOrdinal("FirstName")) & " " &
                                       ReadTable.GetValue(ReadTable.GetOrdinal("LastName"))


                    End Select

                    ' Convert.ToString turns a DBNull alias into an empty string, so a null alias
                    ' and an empty alias both end up as "".
                    If Convert.ToString(ReadTable.GetValue(ReadTable.GetOrdinal("partyAlias"))) <> "" Then
                        partyAlias =
                        ReadTable.GetValue(ReadTable.GetOrdinal("partyAlias"))
                    Else
                        partyAlias = ""
                    End If


                    ' PartyTypeID values 1 to 6 each map to a fixed Hebrew role label; any other
                    ' value gives an empty role.
                    Select Case Convert.ToInt16(ReadTable.GetValue(ReadTable.GetOrdinal("PartyTypeID")))

                        Case 1

                            roleName = "צד"

                        Case 2

                            roleName = "בא כח"

                        Case 3

                            roleName = "מסייע"
                        Case 4

                            roleName = "עד"

                        Case 5

                            roleName = "מומחה"
                        Case 6

                            roleName = "מחזיק"
                        Case Else

                            roleName = ""


                    End Select
                    ' The label puts the name, a line break, the role in parentheses and then the
                    ' alias, so an unknown PartyTypeID still prints empty parentheses.
                    mChildNode = TreeList1.AppendNode(vbObject, _partiesNode)
                    mChildNode.SetValue("name", ItemText & " : " & vbCrLf & " (" & roleName & ") " & partyAlias)

                    mChildNode.ImageIndex = 4
                    mChildNode.SelectImageIndex = 4


                Loop
            End If

            CourtDocumentHub.CloseObject(ReadTable)
            'Documents

            ReadTable =
                    CourtDocumentHub.ExecuteReaderQuery(
                        "SELECT * FROM Document WHERE [CaseDisplayIdentifier]='" & SqlCaseIdentifier &
                        "' ORDER BY IncludedDate DESC")
            ' Documents come newest first by IncludedDate and all go under the documents-by-day
            ' group.
            If ReadTable.HasRows Then

                Do While ReadTable.Read

                    ' The type label is looked up in rt_DocumentType by the row's DocumentType
                    ' value, matched against RowKey.
                    ItemText = CourtDocumentHub.LookupValueById("rt_DocumentType",
                                                              Convert.ToInt16(
                                                      ReadTable.GetValue(ReadTable.GetOrdinal("DocumentType"))),
                                                              "RowKey", "Value",
                                                              False)


                    ' Joining "" with a DBNull description gives "", so the " - description"
                    ' suffix is added only for a description that has text.
                    If "" & ReadTable.GetValue(ReadTable.GetOrdinal("DocumentDesc")) <> "" Then
                        ItemText = ItemText & " - " & ReadTable.GetValue(ReadTable.GetOrdinal("DocumentDesc"))


                    End If

                    ' The label has the form DocumentID-dd-MM-yyyy : text, so DocumentID 987
                    ' included on 3 March 2021 reads "987-03-03-2021 : " followed by the type
                    ' text.
                    mChildNode = TreeList1.AppendNode(vbObject, _documentsByDayNode)
                    mChildNode.SetValue("name",
                                        ReadTable.GetValue(ReadTable.GetOrdinal("DocumentID")) & "-" &
                                        Format(ReadTable.GetValue(ReadTable.GetOrdinal("IncludedDate")),
                                               "dd-MM-yyyy") & " : " & ItemText)
                    ' DocumentID, DocumentType and DocumentPath are stored as node values next to
                    ' the visible name, so other code can read them from the node.
                    mChildNode.SetValue("DocumentID", ReadTable.GetValue(ReadTable.GetOrdinal("DocumentID")))
                    mChildNode.SetValue("DocumentType",
                                        ReadTable.GetValue(ReadTable.GetOrdinal("DocumentType")))


                    ' A document counts as stored locally when AppDirectory\DOCS\NETM\<case
                    ' identifier>\<DocumentID>.Pdf exists. For example, case A17 with DocumentID
                    ' 987 maps to ...\DOCS\NETM\A17\987.Pdf.
                    If File.Exists(CourtDocumentHub.AppDirectory & "\DOCS\NETM\" & mCaseDisplayIdentifier & "\" &
                                   ReadTable.GetValue(ReadTable.GetOrdinal("DocumentID")) & ".Pdf") = True Then
                        ' A local file gives the node image 0 and selected image 2 and stores the
                        ' full path; otherwise both images are 1 and DocumentPath is set to "".
                        mChildNode.ImageIndex = 0
                        mChildNode.SelectImageIndex = 2
                        mChildNode.SetValue("DocumentPath",
                                            CourtDocumentHub.AppDirectory & "\DOCS\NETM\" & mCaseDisplayIdentifier & "\" &
                                            ReadTable.GetValue(ReadTable.GetOrdinal("DocumentID")) & ".Pdf")

                    Else
                        mChildNode.ImageIndex = 1
                        mChildNode.SelectImageIndex = 1
                        mChildNode.SetValue("DocumentPath", "")

                    End If

                Loop
            End If
            CourtDocumentHub.CloseObject(ReadTable)

            'Decisions

            ReadTable =
                    CourtDocumentHub.ExecuteReaderQuery(
                        "SELECT * FROM Decision WHERE [CaseDisplayIdentifier]='" & SqlCaseIdentifier &
                        "' ORDER BY DecisionSignatureDate Desc")

            ' Decisions go newest first by signature date; their DocumentType is set to "" because
            ' the Decision rows give no type for it.
            If ReadTable.HasRows Then
                Do While ReadTable.Read
                    mChildNode = TreeList1.AppendNode(vbObject, _decisionsNode)
                    mChildNode.SetValue("name",
                                        ReadTable.GetValue(ReadTable.GetOrdinal("DocumentID")) & "-" &
                                        Format(
                                            ReadTable.GetValue(
                                                ReadTable.GetOrdinal("DecisionSignatureDate")), "dd-MM-yyyy") & " : " &
                                        ReadTable.GetValue(ReadTable.GetOrdinal("DecisionName")))
                    mChildNode.SetValue("DocumentID", ReadTable.GetValue(ReadTable.GetOrdinal("DocumentID")))
                    mChildNode.SetValue("DocumentType", "")
                    ' The same local-PDF test as for documents, keyed by this decision's
                    ' DocumentID.
                    If File.Exists(CourtDocumentHub.AppDirectory & "\DOCS\NETM\" & mCaseDisplayIdentifier & "\" &
                                   ReadTable.GetValue(ReadTable.GetOrdinal("DocumentID")) & ".Pdf") = True Then
                        mChildNode.ImageIndex = 0
                        mChildNode.SelectImageIndex = 2
                        mChildNode.SetValue("DocumentPath",
                                            CourtDocumentHub.AppDirectory & "\DOCS\NETM\" & mCaseDisplayIdentifier & "\" &
                                            ReadTable.GetValue(ReadTable.GetOrdinal("DocumentID")) & ".Pdf")

                    Else
                        mChildNode.ImageIndex = 1
                        mChildNode.SelectImageIndex = 1
                        mChildNode.SetValue("DocumentPath", "")

                    End If

                Loop
            End If
            CourtDocumentHub.CloseObject(ReadTable)


            'Entities
            ReadTable =
                    CourtDocumentHub.ExecuteReaderQuery(
                        "SELECT * FROM EntityData WHERE [CaseDisplayIdentifier]='" & (SqlCaseIdentifier) &
                        "' ORDER BY EntityDate")
            ' EntityData rows fill the proceedings group, oldest first by EntityDate, and take
            ' their type from DocumentTypeID.
            If ReadTable.HasRows Then
                Do While ReadTable.Read
                    mChildNode = TreeList1.AppendNode(vbObject, _proceedingsNode)
                    mChildNode.SetValue("name",
                                        ReadTable.GetValue(ReadTable.GetOrdinal("DocumentID")) & "-" &
                                        Format(ReadTable.GetValue(ReadTable.GetOrdinal("EntityDate")), "dd-MM-yyyy") &
                                        " : " & ReadTable.GetValue(ReadTable.GetOrdinal("EntityDisplayName")))
                    mChildNode.SetValue("DocumentID", ReadTable.GetValue(ReadTable.GetOrdinal("DocumentID")))
                    mChildNode.SetValue("DocumentType", ReadTable.GetValue(ReadTable.GetOrdinal("DocumentTypeID")))
                    ' The same local-PDF test, so a proceeding shares its file with any other node
                    ' that has the same DocumentID.
                    If File.Exists(CourtDocumentHub.AppDirectory & "\DOCS\NETM\" & mCaseDisplayIdentifier & "\" &
                                   ReadTable.GetValue(ReadTable.GetOrdinal("DocumentID")) & ".Pdf") = True Then
                        mChildNode.ImageIndex = 0
                        mChildNode.SelectImageIndex = 2
                        mChildNode.SetValue("DocumentPath",
                                            CourtDocumentHub.AppDirectory & "\DOCS\NETM\" & mCaseDisplayIdentifier & "\" &
                                            ReadTable.GetValue(ReadTable.GetOrdinal("DocumentID")) & ".Pdf")

                    Else
                        mChildNode.ImageIndex = 1
                        mChildNode.SelectImageIndex = 1
                        mChildNode.SetValue("DocumentPath", "")

                    End If
                Loop


            End If
            CourtDocumentHub.CloseObject(ReadTable)
            'Activity

            ReadTable =
                    CourtDocumentHub.ExecuteReaderQuery(
                        "SELECT * FROM Activity WHERE [CaseDisplayIdentifier]='" & (SqlCaseIdentifier) &
                        "' ORDER BY SubmissionTaskTargetDate DESC")
            ' Activities use SubmissionTaskDocumentID both as the label prefix and as the key for
            ' the file lookup, and come latest target date first.
            If ReadTable.HasRows Then
                Do While ReadTable.Read
                    mChildNode = TreeList1.AppendNode(vbObject, _activitiesNode)
                    mChildNode.SetValue("name",
                                        ReadTable.GetValue(ReadTable.GetOrdinal("SubmissionTaskDocumentID")) & "-" &
                                        Format(
                                            ReadTable.GetValue(
                                                ReadTable.GetOrdinal("SubmissionTaskTargetDate")), "dd-MM-yyyy") &
                                        " : " & ReadTable.GetValue(ReadTable.GetOrdinal("SubmissionTaskDesc")))
                    mChildNode.SetValue("DocumentID",
                                        ReadTable.GetValue(ReadTable.GetOrdinal("SubmissionTaskDocumentID")))
                    mChildNode.SetValue("DocumentType", "")
                    ' Here the PDF name is built from SubmissionTaskDocumentID rather than
                    ' DocumentID.
                    If File.Exists(CourtDocumentHub.AppDirectory & "\DOCS\NETM\" & mCaseDisplayIdentifier & "\" &
                                   ReadTable.GetValue(ReadTable.GetOrdinal("SubmissionTaskDocumentID")) & ".Pdf") = _
                            True Then
                        mChildNode.ImageIndex = 0
                        mChildNode.SelectImageIndex = 2
                        mChildNode.SetValue("DocumentPath",
                                            CourtDocumentHub.AppDirectory & "\DOCS\NETM\" & mCaseDisplayIdentifier & "\" &
                                            ReadTable.GetValue(ReadTable.GetOrdinal("SubmissionTaskDocumentID")) & ".Pdf")

                    Else
                        mChildNode.ImageIndex = 1
                        mChildNode.SelectImageIndex = 1
                        mChildNode.SetValue("DocumentPath", "")

                    End If

                Loop

            End If
            CourtDocumentHub.CloseObject(ReadTable)

            'Litigation Paper
            ReadTable =
                    CourtDocumentHub.ExecuteReaderQuery(
                        "SELECT * FROM Plea WHERE [CaseDisplayIdentifier]='" &
                        (SqlCaseIdentifier) &
                        "' ORDER BY DocumentIncludedDate")
            ' Plea rows fill the pleadings group, oldest first by DocumentIncludedDate, with
            ' DocumentDesc as the label text.
            If ReadTable.HasRows Then
                Do While ReadTable.Read
                    mChildNode = TreeList1.AppendNode(vbObject, _pleadingsNode)
                    mChildNode.SetValue("name",
                                        ReadTable.GetValue(ReadTable.GetOrdinal("DocumentID")) & "-" &
                                        Format(ReadTable.GetValue(ReadTable.GetOrdinal("DocumentIncludedDate")),
                                               "dd-MM-yyyy") & " : " & ReadTable.GetValue(ReadTable.GetOrdinal("DocumentDesc")))
                    mChildNode.SetValue("DocumentID", ReadTable.GetValue(ReadTable.GetOrdinal("DocumentID")))
                    mChildNode.SetValue("DocumentType", ReadTable.GetValue(ReadTable.GetOrdinal("DocumentTypeID")))

                    ' The same local-PDF test applies to each plea.
                    If File.Exists(CourtDocumentHub.AppDirectory & "\DOCS\NETM\" & mCaseDisplayIdentifier & "\" &
                                   ReadTable.GetValue(ReadTable.GetOrdinal("DocumentID")) & ".Pdf") = True Then
                        mChildNode.ImageIndex = 0
                        mChildNode.SelectImageIndex = 2
                        mChildNode.SetValue("DocumentPath",
                                            CourtDocumentHub.AppDirectory & "\DOCS\NETM\" & mCaseDisplayIdentifier & "\" &
                                            ReadTable.GetValue(ReadTable.GetOrdinal("DocumentID")) & ".Pdf")

                    Else
                        mChildNode.ImageIndex = 1
                        mChildNode.SelectImageIndex = 1
                        mChildNode.SetValue("DocumentPath", "")

                    End If
                Loop

            End If
            CourtDocumentHub.CloseObject(ReadTable)

            'Protocols
            ReadTable =
                    CourtDocumentHub.ExecuteReaderQuery(
                        "SELECT * FROM Protocol WHERE [CaseDisplayIdentifier]='" & SqlCaseIdentifier &
                        "' ORDER BY ChangeDate Desc")
            ' Protocols go newest first by ChangeDate, and their label ends with LastEditor
            ' instead of a description.
            If ReadTable.HasRows Then
                Do While ReadTable.Read
                    mChildNode = TreeList1.AppendNode(vbObject, _protocolsNode)
                    mChildNode.SetValue("name",
                                        ReadTable.GetValue(ReadTable.GetOrdinal("DocumentID")) & "-" &
                                        Format(
                                            ReadTable.GetValue(
                                                ReadTable.GetOrdinal("ChangeDate")), "dd-MM-yyyy") & " : " &
                                        ReadTable.GetValue(ReadTable.GetOrdinal("LastEditor")))
                    mChildNode.SetValue("DocumentID", ReadTable.GetValue(ReadTable.GetOrdinal("DocumentID")))
                    mChildNode.SetValue("DocumentType", "")
                    ' Protocol files are found by the same
                    ' AppDirectory\DOCS\NETM\<case>\<DocumentID>.Pdf rule.
                    If File.Exists(CourtDocumentHub.AppDirectory & "\DOCS\NETM\" & mCaseDisplayIdentifier & "\" &
                                   ReadTable.GetValue(ReadTable.GetOrdinal("DocumentID")) & ".Pdf") = True Then
                        mChildNode.ImageIndex = 0
                        mChildNode.SelectImageIndex = 2
                        mChildNode.SetValue("DocumentPath",
                                            CourtDocumentHub.AppDirectory & "\DOCS\NETM\" & mCaseDisplayIdentifier & "\" &
                                            ReadTable.GetValue(ReadTable.GetOrdinal("DocumentID")) & ".Pdf")

                    Else
                        mChildNode.ImageIndex = 1
                        mChildNode.SelectImageIndex = 1
                        mChildNode.SetValue("DocumentPath", "")

                    End If
                Loop
            End If
            ' This closes the last reader on the normal path; nodes already added stay in the
            ' tree.
            CourtDocumentHub.CloseObject(ReadTable)

        Catch ex As Exception
            ' Any error in the fill lands here: it is logged, the open reader is closed, and nodes
            ' added before the error remain in the tree.
            CourtDocumentHub.LogError(ex, "")
            CourtDocumentHub.CloseObject(ReadTable)
            TreeList1.Tag = Nothing
        End Try
    End Sub

End Class
End Namespace
