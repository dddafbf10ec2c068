Namespace CalleRa
Partial Class XtraForm1
    Inherits DevExpress.XtraEditors.XtraForm

    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents CaseIdentificationBindingSource As System.Windows.Forms.BindingSource
    Friend WithEvents SqlDataSource1 As DevExpress.DataAccess.Sql.SqlDataSource
    Friend WithEvents PdfCommandBar1 As DevExpress.XtraPdfViewer.Bars.PdfCommandBar
    Friend WithEvents ContextMenuStrip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PdfViewer1 As DevExpress.XtraPdfViewer.PdfViewer
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents Label2 As Label
    Friend WithEvents Label1 As Label
    Friend WithEvents LClientName As Label
    Friend WithEvents LClient As Label
    Friend WithEvents GroupControl3 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents LEntityatWork As Label
    Friend WithEvents LProgress As Label
    Friend WithEvents Button8 As Button
    Friend WithEvents ProgressBar2 As ProgressBar
    Friend WithEvents Button9 As Button
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents TreeList1 As DevExpress.XtraTreeList.TreeList
    Friend WithEvents colname As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents colDocumentID As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents colDocumentType As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents colDocumentPath As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents colSittingPhase As DevExpress.XtraTreeList.Columns.TreeListColumn
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem7 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem5 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents PdfCommandBar3 As DevExpress.XtraPdfViewer.Bars.PdfCommandBar
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents GroupControl4 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents btnOpen As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnSave As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents btnPrint As DevExpress.XtraEditors.SimpleButton
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents LMsg As Label
    Friend WithEvents LTikNum As Label
    Friend WithEvents Button1 As Button
    Friend WithEvents tmrRounds As Timer
    Friend WithEvents BehaviorManager1 As DevExpress.Utils.Behaviors.BehaviorManager
    Friend WithEvents colCaseDisplayIdentifier As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colCaseTypeShortName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colTikName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colCaseOpenDate As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colCourtName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colCaseStatusName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colCaseCloseDate As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colLastImport As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colPrimeID As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colImportDate As DevExpress.XtraGrid.Columns.GridColumn
End Class
End Namespace
