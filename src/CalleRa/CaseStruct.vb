' Holds one case record as a flat set of public auto-properties with no logic, so each value is
' whatever a caller assigns, and nothing is validated or kept consistent between related fields
' such as the IDs and their names.
Namespace CalleRa
Public Class CaseStruct
    Public Property CaseID As Integer
    Public Property CaseTypeShortName As String
    Public Property CaseDisplayIdentifier As String
    Public Property CaseName As String
    Public Property CourtName As String
    ''' <summary>
    ''' Properties typed Object accept any value or Nothing, so typed code must cast or convert them
    ''' before use; narrowing one to a concrete type means checking every assignment to it.
    ''' </summary>
    Public Property CaseLinkTypeName As Object
    Public Property CaseStatusName As String
    Public Property CaseGroupLinkID As Object
    Public Property CaseLinkImg As Object
    ''' <summary>
    ''' Integer properties start at 0 until assigned, so an unset ID reads the same as an ID of
    ''' zero.
    ''' </summary>
    Public Property CourtID As Integer
    Public Property ProceedingID As Integer
    Public Property CourtDisplayName As String
    Public Property CaseLinkTypeID As Object
    Public Property CaselinkID As Object
    Public Property CaseNumber As Integer
    Public Property CaseYear As Integer
    Public Property CaseMonth As Integer
    Public Property NumeratorGroupID As Integer
    Public Property IsExternal As Object
    Public Property CanDisplayPlea As Object
    Public Property ExternalCaseID As Object
    Public Property ExternalCaseNote As Object
    Public Property PleaDocumentID As Integer
    Public Property CaseLeadingOrMain As Object
    Public Property LinkedCasesCount As Object
    Public Property CaseInterestID As Integer
    Public Property CaseInterestName As String
    Public Property CaseTypeID As Integer
    Public Property CaseStatusID As Integer
    Public Property CaseTypeDesc As Object
    Public Property IsUnconvertedCase As Object
    Public Property SubCaseNumber As Object
    ''' <summary>
    ''' Open and close dates are kept as unparsed strings, so ordering or comparing them requires
    ''' parsing first.
    ''' </summary>
    Public Property CaseOpenDate As String
    Public Property CaseCloseDate As String
    Public Property CaseOrderDesc As Object
    Public Property ClaimAmount As Object
    Public Property CaseInterestDesc As Object
    Public Property PrimaryCaseInterestDesc As Object
    Public Property SecondaryCaseInterestDesc As Object
    Public Property CrimeClassificationDesc As Object
    ''' <summary>
    ''' Boolean flags start as False, so an unset flag can't be told apart from an explicit False.
    ''' </summary>
    Public Property IsCaseLinked As Boolean
    Public Property ProcedureID As Integer
    Public Property CaseRuleName As Object
    Public Property CaseNote As Object
    Public Property PreviousProcedureID As Object
    Public Property DecisionID As Object
    Public Property IsMainCase As Object
    Public Property IsLeadingCase As Object
    Public Property IsAllStartDataCollected As Boolean
    ''' <summary>
    ''' PreviousCaseYear is a String while CaseYear is an Integer, so comparing a case with its
    ''' previous one needs a conversion.
    ''' </summary>
    Public Property PreviousCaseYear As String
    Public Property PreviousCaseNumber As Integer
    Public Property PreviousCourtID As Integer
    Public Property PreviousCaseTypeID As Integer
    Public Property JudicialTypeID As Integer
    Public Property CaseJudgeName As Object
    Public Property CaseJudgeFirstName As Object
    Public Property CaseJudgeLastName As Object
    Public Property JudicalPersonID As Object
    Public Property IsJudicalPanel As Object
    Public Property PrivilegeID As Integer
    Public Property RemoveLinkDesc As Object
    Public Property RemoveLinkDate As Object
    Public Property CaseAdministratorUPN As Object
    Public Property CaseAdministratorStartDate As Object
    Public Property GroupCaseID As Object
    Public Property GroupCaseDisplayIdentifier As Object
    Public Property RealCaseGroupLinkID As Object
End Class
End Namespace
