Namespace CalleRa
Partial Class XtraForm1
    Inherits DevExpress.XtraEditors.XtraForm

    Friend WithEvents colStopImport As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colLastDate As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colNextDate As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colInProccess As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colWithErrores As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colErrMessage As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colErrDate As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colCaseInterestName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents CheckBox1 As CheckBox
    Friend WithEvents ChkOverwrite As CheckBox
    Friend WithEvents Button2 As Button
    Friend WithEvents btnDelete As Button
    Friend WithEvents btnProgramer As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents mainToolTip As ToolTip
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents LProcess As Label
    Friend WithEvents SplitterItem1 As DevExpress.XtraLayout.SplitterItem
    Friend WithEvents SplitterItem2 As DevExpress.XtraLayout.SplitterItem
    Friend WithEvents Button4 As Button
    Friend WithEvents btnExit As Button
    Friend WithEvents Button5 As Button
    Friend WithEvents chkDontShowClose As CheckBox
    Friend WithEvents SplitterItem3 As DevExpress.XtraLayout.SplitterItem
    Friend WithEvents SplitterItem4 As DevExpress.XtraLayout.SplitterItem
    Friend WithEvents SplitterItem5 As DevExpress.XtraLayout.SplitterItem
    Friend WithEvents LVersion As Label
    Friend WithEvents btnRefresh As Button
    Friend WithEvents btnHelp As Button
    Friend WithEvents LValidLicense As Label
    Friend WithEvents ChkPeriod As CheckBox
    Friend WithEvents LTikDir As Label
    Friend WithEvents RadialMenu1 As DevExpress.XtraBars.Ribbon.RadialMenu
    Friend WithEvents BarButtonItem1 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem2 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem3 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem4 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem5 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem6 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem7 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarButtonItem8 As DevExpress.XtraBars.BarButtonItem
    Friend WithEvents BarManager1 As DevExpress.XtraBars.BarManager
    Friend WithEvents barDockControlTop As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlBottom As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlLeft As DevExpress.XtraBars.BarDockControl
    Friend WithEvents barDockControlRight As DevExpress.XtraBars.BarDockControl
    Friend WithEvents btnDocsPad As Button
End Class
End Namespace
