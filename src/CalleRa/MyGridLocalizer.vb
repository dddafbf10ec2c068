Imports DevExpress.XtraGrid.Localization

Namespace CalleRa
''' <summary>
''' The grid's texts in Hebrew; DocsPad makes it the active localizer.
''' </summary>
Public Class MyGridLocalizer
    Inherits GridLocalizer

    Public Overrides Function GetLocalizedString(ByVal id As GridStringId) As String
        Select Case id
            Case GridStringId.MenuColumnSortAscending : Return "מיון בסדר עולה"
            Case GridStringId.MenuColumnSortDescending : Return "מיון בסדר יורד"
            Case GridStringId.MenuColumnClearSorting : Return "ביטול מיון"
        End Select
        Return MyBase.GetLocalizedString(id)
    End Function
End Class
End Namespace
