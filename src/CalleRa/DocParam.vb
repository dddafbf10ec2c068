Namespace CalleRa
''' <summary>
''' One document request of an import: the values that ProccessDocumentXML takes, in its parameter
''' order, carried with the request and its reply.
''' </summary>
Public Class DocParam
    Public FileContent As String
    Public XmlFilesPath As String
    Public mRequestID As String
    Public mImportID As Long
    Public mCaseDisplayIdentifier As String
    Public retDocID As String
    Public IsOverwrite As Boolean
    Public TblID As String
    Public TikDocsDir As String
    Public DocErr As String
    Public mRequest As String

    Public Sub New(ByVal FileContent As String, ByVal XmlFilesPath As String, ByVal mRequestID As String, ByVal mImportID As Long, ByVal mCaseDisplayIdentifier As String, ByVal retDocID As String, ByVal IsOverwrite As Boolean, ByVal TblID As String, ByVal TikDocsDir As String, ByVal DocErr As String)
        Me.FileContent = FileContent
        Me.XmlFilesPath = XmlFilesPath
        Me.mRequestID = mRequestID
        Me.mImportID = mImportID
        Me.mCaseDisplayIdentifier = mCaseDisplayIdentifier
        Me.retDocID = retDocID
        Me.IsOverwrite = IsOverwrite
        Me.TblID = TblID
        Me.TikDocsDir = TikDocsDir
        Me.DocErr = DocErr
    End Sub
End Class
End Namespace
