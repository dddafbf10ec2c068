Imports System.ComponentModel
Imports MadMilkman.Ini
Imports System.Net.NetworkInformation
Imports System.Security.Permissions
Imports DevExpress.Utils.Behaviors
Imports CalleRa
Namespace CalleRa
Partial Class XtraForm1
    Inherits DevExpress.XtraEditors.XtraForm

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me._components = New System.ComponentModel.Container()
        Dim SelectQuery1 As DevExpress.DataAccess.Sql.SelectQuery = New DevExpress.DataAccess.Sql.SelectQuery()
        Dim AllColumns1 As DevExpress.DataAccess.Sql.AllColumns = New DevExpress.DataAccess.Sql.AllColumns()
        Dim Table1 As DevExpress.DataAccess.Sql.Table = New DevExpress.DataAccess.Sql.Table()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(XtraForm1))
        Me.SqlDataSource1 = New DevExpress.DataAccess.Sql.SqlDataSource(Me._components)
        Me.CaseIdentificationBindingSource = New System.Windows.Forms.BindingSource(Me._components)
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me._components)
        Me.PdfCommandBar1 = New DevExpress.XtraPdfViewer.Bars.PdfCommandBar()
        Me.PdfViewer1 = New DevExpress.XtraPdfViewer.PdfViewer()
        Me.ContextMenuStrip1 = New System.Windows.Forms.ContextMenuStrip(Me._components)
        Me.PdfCommandBar3 = New DevExpress.XtraPdfViewer.Bars.PdfCommandBar()
        Me.TreeList1 = New DevExpress.XtraTreeList.TreeList()
        Me.colname = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.colDocumentID = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.colDocumentType = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.colDocumentPath = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.colSittingPhase = New DevExpress.XtraTreeList.Columns.TreeListColumn()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.colCaseDisplayIdentifier = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colCaseTypeShortName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colTikName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colCaseOpenDate = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colCourtName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colCaseStatusName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colCaseCloseDate = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colLastImport = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colErrDate = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colErrMessage = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colPrimeID = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colImportDate = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colStopImport = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colLastDate = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colNextDate = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colInProccess = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colWithErrores = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colCaseInterestName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.btnProgramer = New System.Windows.Forms.Button()
        Me.LMsg = New System.Windows.Forms.Label()
        Me.GroupControl3 = New DevExpress.XtraEditors.GroupControl()
        Me.ChkPeriod = New System.Windows.Forms.CheckBox()
        Me.LValidLicense = New System.Windows.Forms.Label()
        Me.btnHelp = New System.Windows.Forms.Button()
        Me.LVersion = New System.Windows.Forms.Label()
        Me.chkDontShowClose = New System.Windows.Forms.CheckBox()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.ChkOverwrite = New System.Windows.Forms.CheckBox()
        Me.LEntityatWork = New System.Windows.Forms.Label()
        Me.LProgress = New System.Windows.Forms.Label()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.btnDocsPad = New System.Windows.Forms.Button()
        Me.LTikDir = New System.Windows.Forms.Label()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.LProcess = New System.Windows.Forms.Label()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.LTikNum = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LClientName = New System.Windows.Forms.Label()
        Me.LClient = New System.Windows.Forms.Label()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem7 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem5 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.GroupControl4 = New DevExpress.XtraEditors.GroupControl()
        Me.btnOpen = New DevExpress.XtraEditors.SimpleButton()
        Me.btnSave = New DevExpress.XtraEditors.SimpleButton()
        Me.btnPrint = New DevExpress.XtraEditors.SimpleButton()
        Me.SplitterItem1 = New DevExpress.XtraLayout.SplitterItem()
        Me.SplitterItem2 = New DevExpress.XtraLayout.SplitterItem()
        Me.SplitterItem3 = New DevExpress.XtraLayout.SplitterItem()
        Me.SplitterItem4 = New DevExpress.XtraLayout.SplitterItem()
        Me.SplitterItem5 = New DevExpress.XtraLayout.SplitterItem()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.tmrRounds = New System.Windows.Forms.Timer(Me._components)
        Me.BehaviorManager1 = New DevExpress.Utils.Behaviors.BehaviorManager(Me._components)
        Me.mainToolTip = New System.Windows.Forms.ToolTip(Me._components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me._components)
        Me.btnExit = New System.Windows.Forms.Button()
        Me.RadialMenu1 = New DevExpress.XtraBars.Ribbon.RadialMenu(Me._components)
        Me.BarButtonItem1 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem2 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem3 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem9 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem4 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem5 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem6 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem7 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarButtonItem8 = New DevExpress.XtraBars.BarButtonItem()
        Me.BarManager1 = New DevExpress.XtraBars.BarManager(Me._components)
        Me.barDockControlTop = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlBottom = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlLeft = New DevExpress.XtraBars.BarDockControl()
        Me.barDockControlRight = New DevExpress.XtraBars.BarDockControl()
        Me.bgWorker = New System.ComponentModel.BackgroundWorker()
        Me.tmrTimer = New System.Windows.Forms.Timer(Me._components)
        Me.BarButtonItem10 = New DevExpress.XtraBars.BarButtonItem()
        CType(Me.CaseIdentificationBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.TreeList1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl3.SuspendLayout()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl4.SuspendLayout()
        CType(Me.SplitterItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitterItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitterItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitterItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitterItem5, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.BehaviorManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RadialMenu1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SqlDataSource1
        '
        Me.SqlDataSource1.ConnectionName = "netdata"
        Me.SqlDataSource1.Name = "SqlDataSource1"
        Table1.MetaSerializable = "<Meta X=""30"" Y=""30"" Width=""125"" Height=""590"" />"
        Table1.Name = "CaseIdentification"
        AllColumns1.Table = Table1
        SelectQuery1.Columns.Add(AllColumns1)
        SelectQuery1.Name = "CaseIdentification"
        SelectQuery1.Tables.Add(Table1)
        Me.SqlDataSource1.Queries.AddRange(New DevExpress.DataAccess.Sql.SqlQuery() {SelectQuery1})
        Me.SqlDataSource1.ResultSchemaSerializable = resources.GetString("SqlDataSource1.ResultSchemaSerializable")
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "Doc-Acrobat.ico")
        Me.ImageList1.Images.SetKeyName(1, "Minus.ico")
        Me.ImageList1.Images.SetKeyName(2, "Book-Open.ico")
        Me.ImageList1.Images.SetKeyName(3, "Tree View.ico")
        Me.ImageList1.Images.SetKeyName(4, "Time Line.ico")
        '
        'PdfCommandBar1
        '
        Me.PdfCommandBar1.BarName = ""
        Me.PdfCommandBar1.Control = Me.PdfViewer1
        Me.PdfCommandBar1.DockCol = 0
        Me.PdfCommandBar1.DockRow = 0
        Me.PdfCommandBar1.FloatLocation = New System.Drawing.Point(146, 271)
        Me.PdfCommandBar1.Offset = 7
        Me.PdfCommandBar1.Text = ""
        '
        'PdfViewer1
        '
        Me.PdfViewer1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.PdfViewer1.Location = New System.Drawing.Point(12, 216)
        Me.PdfViewer1.Name = "PdfViewer1"
        Me.PdfViewer1.Size = New System.Drawing.Size(666, 418)
        Me.PdfViewer1.TabIndex = 5
        '
        'ContextMenuStrip1
        '
        Me.ContextMenuStrip1.ImageScalingSize = New System.Drawing.Size(20, 20)
        Me.ContextMenuStrip1.Name = "ContextMenuStrip1"
        Me.ContextMenuStrip1.Size = New System.Drawing.Size(61, 4)
        '
        'PdfCommandBar3
        '
        Me.PdfCommandBar3.BarName = ""
        Me.PdfCommandBar3.Control = Me.PdfViewer1
        Me.PdfCommandBar3.DockCol = 0
        Me.PdfCommandBar3.DockRow = 0
        Me.PdfCommandBar3.DockStyle = DevExpress.XtraBars.BarDockStyle.Top
        Me.PdfCommandBar3.Text = ""
        '
        'TreeList1
        '
        Me.TreeList1.Columns.AddRange(New DevExpress.XtraTreeList.Columns.TreeListColumn() {Me.colname, Me.colDocumentID, Me.colDocumentType, Me.colDocumentPath, Me.colSittingPhase})
        Me.TreeList1.Cursor = System.Windows.Forms.Cursors.Default
        Me.TreeList1.Location = New System.Drawing.Point(692, 448)
        Me.TreeList1.Name = "TreeList1"
        Me.TreeList1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.TreeList1.Size = New System.Drawing.Size(715, 186)
        Me.TreeList1.TabIndex = 6
        '
        'colname
        '
        Me.colname.Caption = "נתוני התיק לפי נט המשפט"
        Me.colname.FieldName = "name"
        Me.colname.Name = "colname"
        Me.colname.OptionsColumn.ReadOnly = True
        Me.colname.Visible = True
        Me.colname.VisibleIndex = 0
        '
        'colDocumentID
        '
        Me.colDocumentID.Caption = "TreeListColumn1"
        Me.colDocumentID.FieldName = "DocumentID"
        Me.colDocumentID.Name = "colDocumentID"
        '
        'colDocumentType
        '
        Me.colDocumentType.Caption = "TreeListColumn2"
        Me.colDocumentType.FieldName = "DocumentType"
        Me.colDocumentType.Name = "colDocumentType"
        '
        'colDocumentPath
        '
        Me.colDocumentPath.Caption = "TreeListColumn3"
        Me.colDocumentPath.FieldName = "DocumentPath"
        Me.colDocumentPath.Name = "colDocumentPath"
        '
        'colSittingPhase
        '
        Me.colSittingPhase.Caption = "TreeListColumn4"
        Me.colSittingPhase.FieldName = "SittingPhase"
        Me.colSittingPhase.Name = "colSittingPhase"
        '
        'GridControl1
        '
        Me.GridControl1.DataMember = "CaseIdentification"
        Me.GridControl1.DataSource = Me.SqlDataSource1
        Me.GridControl1.EmbeddedNavigator.Buttons.Append.Visible = False
        Me.GridControl1.EmbeddedNavigator.Buttons.CancelEdit.Visible = False
        Me.GridControl1.EmbeddedNavigator.Buttons.Edit.Visible = False
        Me.GridControl1.EmbeddedNavigator.Buttons.EndEdit.Visible = False
        Me.GridControl1.EmbeddedNavigator.Buttons.Remove.Visible = False
        Me.GridControl1.Location = New System.Drawing.Point(692, 165)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.GridControl1.Size = New System.Drawing.Size(715, 269)
        Me.GridControl1.TabIndex = 11
        Me.GridControl1.UseEmbeddedNavigator = True
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colCaseDisplayIdentifier, Me.colCaseTypeShortName, Me.colTikName, Me.colCaseOpenDate, Me.colCourtName, Me.colCaseStatusName, Me.colCaseCloseDate, Me.colLastImport, Me.colErrDate, Me.colErrMessage, Me.colPrimeID, Me.colImportDate, Me.colStopImport, Me.colLastDate, Me.colNextDate, Me.colInProccess, Me.colWithErrores, Me.colCaseInterestName})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.HorzScrollVisibility = DevExpress.XtraGrid.Views.Base.ScrollVisibility.Always
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridView1.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridView1.OptionsBehavior.AutoSelectAllInEditor = False
        Me.GridView1.OptionsBehavior.EditingMode = DevExpress.XtraGrid.Views.Grid.GridEditingMode.Inplace
        Me.GridView1.OptionsEditForm.EditFormColumnCount = 2
        Me.GridView1.OptionsView.ShowAutoFilterRow = True
        Me.GridView1.OptionsView.ShowGroupPanel = False
        '
        'colCaseDisplayIdentifier
        '
        Me.colCaseDisplayIdentifier.Caption = "מס' תיק"
        Me.colCaseDisplayIdentifier.FieldName = "CaseDisplayIdentifier"
        Me.colCaseDisplayIdentifier.MinWidth = 120
        Me.colCaseDisplayIdentifier.Name = "colCaseDisplayIdentifier"
        Me.colCaseDisplayIdentifier.OptionsColumn.AllowEdit = False
        Me.colCaseDisplayIdentifier.OptionsColumn.AllowMove = False
        Me.colCaseDisplayIdentifier.OptionsColumn.ReadOnly = True
        Me.colCaseDisplayIdentifier.Visible = True
        Me.colCaseDisplayIdentifier.VisibleIndex = 0
        Me.colCaseDisplayIdentifier.Width = 120
        '
        'colCaseTypeShortName
        '
        Me.colCaseTypeShortName.Caption = "סוג"
        Me.colCaseTypeShortName.FieldName = "CaseTypeShortName"
        Me.colCaseTypeShortName.MinWidth = 40
        Me.colCaseTypeShortName.Name = "colCaseTypeShortName"
        Me.colCaseTypeShortName.OptionsColumn.AllowEdit = False
        Me.colCaseTypeShortName.OptionsColumn.AllowMove = False
        Me.colCaseTypeShortName.OptionsColumn.ReadOnly = True
        Me.colCaseTypeShortName.Visible = True
        Me.colCaseTypeShortName.VisibleIndex = 1
        Me.colCaseTypeShortName.Width = 40
        '
        'colTikName
        '
        Me.colTikName.Caption = "שם התיק"
        Me.colTikName.FieldName = "TikName"
        Me.colTikName.MinWidth = 140
        Me.colTikName.Name = "colTikName"
        Me.colTikName.OptionsColumn.AllowEdit = False
        Me.colTikName.OptionsColumn.ReadOnly = True
        Me.colTikName.Visible = True
        Me.colTikName.VisibleIndex = 2
        Me.colTikName.Width = 140
        '
        'colCaseOpenDate
        '
        Me.colCaseOpenDate.Caption = "ת. פתיחה"
        Me.colCaseOpenDate.FieldName = "CaseOpenDate"
        Me.colCaseOpenDate.MinWidth = 75
        Me.colCaseOpenDate.Name = "colCaseOpenDate"
        Me.colCaseOpenDate.OptionsColumn.AllowEdit = False
        Me.colCaseOpenDate.OptionsColumn.ReadOnly = True
        Me.colCaseOpenDate.Visible = True
        Me.colCaseOpenDate.VisibleIndex = 3
        '
        'colCourtName
        '
        Me.colCourtName.Caption = "בית משפט"
        Me.colCourtName.FieldName = "CourtName"
        Me.colCourtName.MinWidth = 100
        Me.colCourtName.Name = "colCourtName"
        Me.colCourtName.OptionsColumn.AllowEdit = False
        Me.colCourtName.OptionsColumn.ReadOnly = True
        Me.colCourtName.Visible = True
        Me.colCourtName.VisibleIndex = 4
        Me.colCourtName.Width = 100
        '
        'colCaseStatusName
        '
        Me.colCaseStatusName.Caption = "מצב"
        Me.colCaseStatusName.FieldName = "CaseStatusName"
        Me.colCaseStatusName.MinWidth = 40
        Me.colCaseStatusName.Name = "colCaseStatusName"
        Me.colCaseStatusName.Visible = True
        Me.colCaseStatusName.VisibleIndex = 5
        Me.colCaseStatusName.Width = 40
        '
        'colCaseCloseDate
        '
        Me.colCaseCloseDate.Caption = "ת. סגירה"
        Me.colCaseCloseDate.FieldName = "CaseCloseDate"
        Me.colCaseCloseDate.MinWidth = 75
        Me.colCaseCloseDate.Name = "colCaseCloseDate"
        Me.colCaseCloseDate.OptionsColumn.AllowEdit = False
        Me.colCaseCloseDate.OptionsColumn.ReadOnly = True
        Me.colCaseCloseDate.Visible = True
        Me.colCaseCloseDate.VisibleIndex = 7
        '
        'colLastImport
        '
        Me.colLastImport.Caption = "יבוא אחרון"
        Me.colLastImport.FieldName = "LastImport"
        Me.colLastImport.MinWidth = 75
        Me.colLastImport.Name = "colLastImport"
        Me.colLastImport.OptionsColumn.AllowEdit = False
        Me.colLastImport.OptionsColumn.ReadOnly = True
        Me.colLastImport.Visible = True
        Me.colLastImport.VisibleIndex = 8
        '
        'colErrDate
        '
        Me.colErrDate.Caption = "ת. שגיאה"
        Me.colErrDate.FieldName = "ErrDate"
        Me.colErrDate.MinWidth = 75
        Me.colErrDate.Name = "colErrDate"
        Me.colErrDate.OptionsColumn.AllowEdit = False
        Me.colErrDate.OptionsColumn.ReadOnly = True
        Me.colErrDate.Visible = True
        Me.colErrDate.VisibleIndex = 9
        '
        'colErrMessage
        '
        Me.colErrMessage.Caption = "תאור שגיאה"
        Me.colErrMessage.FieldName = "ErrMessage"
        Me.colErrMessage.MinWidth = 140
        Me.colErrMessage.Name = "colErrMessage"
        Me.colErrMessage.OptionsColumn.AllowEdit = False
        Me.colErrMessage.OptionsColumn.ReadOnly = True
        Me.colErrMessage.Visible = True
        Me.colErrMessage.VisibleIndex = 10
        Me.colErrMessage.Width = 140
        '
        'colPrimeID
        '
        Me.colPrimeID.FieldName = "PrimeID"
        Me.colPrimeID.Name = "colPrimeID"
        '
        'colImportDate
        '
        Me.colImportDate.FieldName = "ImportDate"
        Me.colImportDate.Name = "colImportDate"
        '
        'colStopImport
        '
        Me.colStopImport.Caption = "לא ליבא"
        Me.colStopImport.FieldName = "StopImport"
        Me.colStopImport.MinWidth = 60
        Me.colStopImport.Name = "colStopImport"
        Me.colStopImport.Visible = True
        Me.colStopImport.VisibleIndex = 6
        '
        'colLastDate
        '
        Me.colLastDate.FieldName = "LastDate"
        Me.colLastDate.Name = "colLastDate"
        '
        'colNextDate
        '
        Me.colNextDate.FieldName = "NextDate"
        Me.colNextDate.Name = "colNextDate"
        '
        'colInProccess
        '
        Me.colInProccess.FieldName = "InProccess"
        Me.colInProccess.Name = "colInProccess"
        '
        'colWithErrores
        '
        Me.colWithErrores.FieldName = "WithErrores"
        Me.colWithErrores.Name = "colWithErrores"
        '
        'colCaseInterestName
        '
        Me.colCaseInterestName.FieldName = "CaseInterestName"
        Me.colCaseInterestName.Name = "colCaseInterestName"
        '
        'btnProgramer
        '
        Me.btnProgramer.Location = New System.Drawing.Point(641, 88)
        Me.btnProgramer.Name = "btnProgramer"
        Me.btnProgramer.Size = New System.Drawing.Size(74, 23)
        Me.btnProgramer.TabIndex = 31
        Me.btnProgramer.Text = "btnProgramer"
        Me.btnProgramer.UseVisualStyleBackColor = True
        Me.btnProgramer.Visible = False
        '
        'LMsg
        '
        Me.LMsg.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LMsg.BackColor = System.Drawing.Color.White
        Me.LMsg.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LMsg.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LMsg.Location = New System.Drawing.Point(14, 97)
        Me.LMsg.Name = "LMsg"
        Me.LMsg.Size = New System.Drawing.Size(534, 18)
        Me.LMsg.TabIndex = 27
        '
        'GroupControl3
        '
        Me.GroupControl3.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupControl3.Controls.Add(Me.ChkPeriod)
        Me.GroupControl3.Controls.Add(Me.LValidLicense)
        Me.GroupControl3.Controls.Add(Me.btnHelp)
        Me.GroupControl3.Controls.Add(Me.LVersion)
        Me.GroupControl3.Controls.Add(Me.chkDontShowClose)
        Me.GroupControl3.Controls.Add(Me.Button5)
        Me.GroupControl3.Controls.Add(Me.Button4)
        Me.GroupControl3.Controls.Add(Me.CheckBox1)
        Me.GroupControl3.Controls.Add(Me.ChkOverwrite)
        Me.GroupControl3.Controls.Add(Me.LEntityatWork)
        Me.GroupControl3.Controls.Add(Me.LProgress)
        Me.GroupControl3.Controls.Add(Me.LMsg)
        Me.GroupControl3.Controls.Add(Me.Button8)
        Me.GroupControl3.Controls.Add(Me.ProgressBar2)
        Me.GroupControl3.Controls.Add(Me.Button9)
        Me.GroupControl3.Location = New System.Drawing.Point(12, 12)
        Me.GroupControl3.Name = "GroupControl3"
        Me.GroupControl3.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.GroupControl3.Size = New System.Drawing.Size(666, 143)
        Me.GroupControl3.TabIndex = 18
        Me.GroupControl3.Text = "יבוא נתונים מנט המשפט"
        '
        'ChkPeriod
        '
        Me.ChkPeriod.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ChkPeriod.AutoSize = True
        Me.ChkPeriod.Location = New System.Drawing.Point(243, 118)
        Me.ChkPeriod.Name = "ChkPeriod"
        Me.ChkPeriod.Size = New System.Drawing.Size(106, 17)
        Me.ChkPeriod.TabIndex = 40
        Me.ChkPeriod.Text = "התחל מחזוריות"
        Me.ChkPeriod.UseVisualStyleBackColor = True
        '
        'LValidLicense
        '
        Me.LValidLicense.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.LValidLicense.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LValidLicense.ForeColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LValidLicense.Location = New System.Drawing.Point(14, 118)
        Me.LValidLicense.Name = "LValidLicense"
        Me.LValidLicense.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LValidLicense.Size = New System.Drawing.Size(189, 17)
        Me.LValidLicense.TabIndex = 39
        Me.LValidLicense.Text = "Licensed until : "
        Me.LValidLicense.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'btnHelp
        '
        Me.btnHelp.Image = CType(resources.GetObject("btnHelp.Image"), System.Drawing.Image)
        Me.btnHelp.Location = New System.Drawing.Point(159, 22)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(25, 23)
        Me.btnHelp.TabIndex = 38
        Me.btnHelp.UseVisualStyleBackColor = True
        '
        'LVersion
        '
        Me.LVersion.BackColor = System.Drawing.Color.White
        Me.LVersion.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LVersion.Location = New System.Drawing.Point(184, 26)
        Me.LVersion.Name = "LVersion"
        Me.LVersion.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LVersion.Size = New System.Drawing.Size(212, 17)
        Me.LVersion.TabIndex = 37
        Me.LVersion.Text = "CalleRa Standard Ver:"
        Me.LVersion.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'chkDontShowClose
        '
        Me.chkDontShowClose.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkDontShowClose.AutoSize = True
        Me.chkDontShowClose.Location = New System.Drawing.Point(367, 119)
        Me.chkDontShowClose.Name = "chkDontShowClose"
        Me.chkDontShowClose.Size = New System.Drawing.Size(147, 17)
        Me.chkDontShowClose.TabIndex = 36
        Me.chkDontShowClose.Text = "לא להציג תיקים סגורים"
        Me.chkDontShowClose.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Button5.ForeColor = System.Drawing.Color.Crimson
        Me.Button5.Image = CType(resources.GetObject("Button5.Image"), System.Drawing.Image)
        Me.Button5.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button5.Location = New System.Drawing.Point(88, 24)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(68, 23)
        Me.Button5.TabIndex = 35
        Me.Button5.Text = "עצור"
        Me.Button5.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button5.UseVisualStyleBackColor = False
        '
        'Button4
        '
        Me.Button4.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Button4.ForeColor = System.Drawing.Color.Crimson
        Me.Button4.Image = CType(resources.GetObject("Button4.Image"), System.Drawing.Image)
        Me.Button4.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button4.Location = New System.Drawing.Point(14, 22)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(68, 24)
        Me.Button4.TabIndex = 34
        Me.Button4.Text = "יציאה"
        Me.Button4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button4.UseVisualStyleBackColor = False
        '
        'CheckBox1
        '
        Me.CheckBox1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.CheckBox1.AutoSize = True
        Me.CheckBox1.Location = New System.Drawing.Point(520, 119)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(136, 17)
        Me.CheckBox1.TabIndex = 33
        Me.CheckBox1.Text = "דלג על תיקים סגורים"
        Me.CheckBox1.UseVisualStyleBackColor = True
        '
        'ChkOverwrite
        '
        Me.ChkOverwrite.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ChkOverwrite.AutoSize = True
        Me.ChkOverwrite.Location = New System.Drawing.Point(572, 98)
        Me.ChkOverwrite.Name = "ChkOverwrite"
        Me.ChkOverwrite.Size = New System.Drawing.Size(84, 17)
        Me.ChkOverwrite.TabIndex = 32
        Me.ChkOverwrite.Text = "שכתב הכל"
        Me.ChkOverwrite.UseVisualStyleBackColor = True
        '
        'LEntityatWork
        '
        Me.LEntityatWork.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LEntityatWork.BackColor = System.Drawing.Color.White
        Me.LEntityatWork.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LEntityatWork.Location = New System.Drawing.Point(15, 76)
        Me.LEntityatWork.Name = "LEntityatWork"
        Me.LEntityatWork.Size = New System.Drawing.Size(642, 17)
        Me.LEntityatWork.TabIndex = 12
        Me.LEntityatWork.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LProgress
        '
        Me.LProgress.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LProgress.BackColor = System.Drawing.Color.White
        Me.LProgress.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LProgress.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LProgress.Location = New System.Drawing.Point(496, 24)
        Me.LProgress.Name = "LProgress"
        Me.LProgress.Size = New System.Drawing.Size(70, 19)
        Me.LProgress.TabIndex = 11
        Me.LProgress.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Button8
        '
        Me.Button8.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button8.Image = CType(resources.GetObject("Button8.Image"), System.Drawing.Image)
        Me.Button8.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button8.Location = New System.Drawing.Point(402, 21)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(88, 25)
        Me.Button8.TabIndex = 3
        Me.Button8.Text = "עדכן נוכחי"
        Me.Button8.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button8.UseVisualStyleBackColor = True
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ProgressBar2.BackColor = System.Drawing.Color.White
        Me.ProgressBar2.Location = New System.Drawing.Point(15, 53)
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(642, 18)
        Me.ProgressBar2.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.ProgressBar2.TabIndex = 1
        '
        'Button9
        '
        Me.Button9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Button9.Image = CType(resources.GetObject("Button9.Image"), System.Drawing.Image)
        Me.Button9.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button9.Location = New System.Drawing.Point(572, 21)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(85, 24)
        Me.Button9.TabIndex = 0
        Me.Button9.Text = "עדכן הכל"
        Me.Button9.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button9.UseVisualStyleBackColor = True
        '
        'GroupControl1
        '
        Me.GroupControl1.AllowTouchScroll = True
        Me.GroupControl1.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.GroupControl1.Controls.Add(Me.btnDocsPad)
        Me.GroupControl1.Controls.Add(Me.LTikDir)
        Me.GroupControl1.Controls.Add(Me.btnRefresh)
        Me.GroupControl1.Controls.Add(Me.LProcess)
        Me.GroupControl1.Controls.Add(Me.btnProgramer)
        Me.GroupControl1.Controls.Add(Me.Button3)
        Me.GroupControl1.Controls.Add(Me.Button2)
        Me.GroupControl1.Controls.Add(Me.btnDelete)
        Me.GroupControl1.Controls.Add(Me.Button1)
        Me.GroupControl1.Controls.Add(Me.LTikNum)
        Me.GroupControl1.Controls.Add(Me.PictureBox1)
        Me.GroupControl1.Controls.Add(Me.Label2)
        Me.GroupControl1.Controls.Add(Me.Label1)
        Me.GroupControl1.Controls.Add(Me.LClientName)
        Me.GroupControl1.Controls.Add(Me.LClient)
        Me.GroupControl1.FireScrollEventOnMouseWheel = True
        Me.GroupControl1.InvertTouchScroll = True
        Me.GroupControl1.Location = New System.Drawing.Point(692, 12)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.GroupControl1.Size = New System.Drawing.Size(715, 139)
        Me.GroupControl1.TabIndex = 19
        Me.GroupControl1.Text = "בעל זכות השימוש"
        '
        'btnDocsPad
        '
        Me.btnDocsPad.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnDocsPad.Image = CType(resources.GetObject("btnDocsPad.Image"), System.Drawing.Image)
        Me.btnDocsPad.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDocsPad.Location = New System.Drawing.Point(26, 67)
        Me.btnDocsPad.Name = "btnDocsPad"
        Me.btnDocsPad.Size = New System.Drawing.Size(110, 35)
        Me.btnDocsPad.TabIndex = 41
        Me.btnDocsPad.Text = "לוח מסמכים"
        Me.btnDocsPad.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDocsPad.UseVisualStyleBackColor = False
        '
        'LTikDir
        '
        Me.LTikDir.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LTikDir.BackColor = System.Drawing.Color.White
        Me.LTikDir.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LTikDir.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LTikDir.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.LTikDir.ForeColor = System.Drawing.Color.Black
        Me.LTikDir.Location = New System.Drawing.Point(334, 106)
        Me.LTikDir.Name = "LTikDir"
        Me.LTikDir.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.LTikDir.Size = New System.Drawing.Size(295, 18)
        Me.LTikDir.TabIndex = 40
        Me.LTikDir.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'btnRefresh
        '
        Me.btnRefresh.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnRefresh.ForeColor = System.Drawing.Color.Blue
        Me.btnRefresh.Image = CType(resources.GetObject("btnRefresh.Image"), System.Drawing.Image)
        Me.btnRefresh.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnRefresh.Location = New System.Drawing.Point(26, 108)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(110, 23)
        Me.btnRefresh.TabIndex = 39
        Me.btnRefresh.Text = "רענן רשימה"
        Me.btnRefresh.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnRefresh.UseVisualStyleBackColor = False
        '
        'LProcess
        '
        Me.LProcess.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LProcess.BackColor = System.Drawing.Color.White
        Me.LProcess.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LProcess.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LProcess.Font = New System.Drawing.Font("Tahoma", 10.0!)
        Me.LProcess.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.LProcess.Location = New System.Drawing.Point(334, 82)
        Me.LProcess.Name = "LProcess"
        Me.LProcess.Size = New System.Drawing.Size(295, 18)
        Me.LProcess.TabIndex = 37
        Me.LProcess.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        Me.LProcess.Visible = False
        '
        'Button3
        '
        Me.Button3.AutoSize = True
        Me.Button3.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.Popup
        Me.Button3.ForeColor = System.Drawing.Color.Blue
        Me.Button3.Image = CType(resources.GetObject("Button3.Image"), System.Drawing.Image)
        Me.Button3.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button3.Location = New System.Drawing.Point(26, 22)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(110, 34)
        Me.Button3.TabIndex = 34
        Me.Button3.Text = "אפשרויות"
        Me.Button3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button3.UseVisualStyleBackColor = False
        '
        'Button2
        '
        Me.Button2.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Button2.ForeColor = System.Drawing.Color.Blue
        Me.Button2.Image = CType(resources.GetObject("Button2.Image"), System.Drawing.Image)
        Me.Button2.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button2.Location = New System.Drawing.Point(142, 79)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(165, 23)
        Me.Button2.TabIndex = 32
        Me.Button2.Text = "מחק תיק נוכחי"
        Me.Button2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button2.UseVisualStyleBackColor = False
        '
        'btnDelete
        '
        Me.btnDelete.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnDelete.ForeColor = System.Drawing.Color.Blue
        Me.btnDelete.Image = CType(resources.GetObject("btnDelete.Image"), System.Drawing.Image)
        Me.btnDelete.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnDelete.Location = New System.Drawing.Point(142, 108)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(165, 23)
        Me.btnDelete.TabIndex = 31
        Me.btnDelete.Text = "מחק תיקים ללא מסמכים"
        Me.btnDelete.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnDelete.UseVisualStyleBackColor = False
        '
        'Button1
        '
        Me.Button1.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Button1.ForeColor = System.Drawing.Color.Blue
        Me.Button1.Image = CType(resources.GetObject("Button1.Image"), System.Drawing.Image)
        Me.Button1.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.Button1.Location = New System.Drawing.Point(156, 28)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(151, 32)
        Me.Button1.TabIndex = 29
        Me.Button1.Text = "הגדר נתוני כרטיס חכם"
        Me.Button1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.Button1.UseVisualStyleBackColor = False
        '
        'LTikNum
        '
        Me.LTikNum.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LTikNum.BackColor = System.Drawing.Color.White
        Me.LTikNum.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LTikNum.Location = New System.Drawing.Point(334, 60)
        Me.LTikNum.Name = "LTikNum"
        Me.LTikNum.Size = New System.Drawing.Size(294, 18)
        Me.LTikNum.TabIndex = 28
        Me.LTikNum.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PictureBox1
        '
        Me.PictureBox1.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(883, 95)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(45, 38)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.PictureBox1.TabIndex = 12
        Me.PictureBox1.TabStop = False
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(647, 58)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 13)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "שם הלקוח"
        Me.Label2.Visible = False
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(667, 33)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(40, 13)
        Me.Label1.TabIndex = 10
        Me.Label1.Text = "הלקוח"
        '
        'LClientName
        '
        Me.LClientName.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LClientName.BackColor = System.Drawing.Color.White
        Me.LClientName.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LClientName.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LClientName.Location = New System.Drawing.Point(334, 34)
        Me.LClientName.Name = "LClientName"
        Me.LClientName.Size = New System.Drawing.Size(221, 16)
        Me.LClientName.TabIndex = 7
        '
        'LClient
        '
        Me.LClient.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LClient.BackColor = System.Drawing.Color.White
        Me.LClient.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.LClient.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.LClient.Location = New System.Drawing.Point(561, 34)
        Me.LClient.Name = "LClient"
        Me.LClient.Size = New System.Drawing.Size(68, 15)
        Me.LClient.TabIndex = 5
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem2, Me.LayoutControlItem3, Me.LayoutControlItem1, Me.LayoutControlItem7, Me.LayoutControlItem5, Me.LayoutControlItem4, Me.SplitterItem1, Me.SplitterItem2, Me.SplitterItem3, Me.SplitterItem4, Me.SplitterItem5})
        Me.LayoutControlGroup1.Name = "Root"
        Me.LayoutControlGroup1.OptionsTableLayoutItem.RowIndex = 1
        Me.LayoutControlGroup1.OptionsTableLayoutItem.RowSpan = 2
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(1419, 646)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.PdfViewer1
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 204)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.OptionsTableLayoutItem.ColumnSpan = 2
        Me.LayoutControlItem2.OptionsTableLayoutItem.RowIndex = 2
        Me.LayoutControlItem2.OptionsTableLayoutItem.RowSpan = 2
        Me.LayoutControlItem2.Size = New System.Drawing.Size(670, 422)
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem2.TextVisible = False
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.TreeList1
        Me.LayoutControlItem3.Location = New System.Drawing.Point(680, 436)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.OptionsTableLayoutItem.ColumnIndex = 2
        Me.LayoutControlItem3.OptionsTableLayoutItem.RowIndex = 3
        Me.LayoutControlItem3.Size = New System.Drawing.Size(719, 190)
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem3.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.GridControl1
        Me.LayoutControlItem1.Location = New System.Drawing.Point(680, 153)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.OptionsTableLayoutItem.ColumnIndex = 2
        Me.LayoutControlItem1.OptionsTableLayoutItem.RowIndex = 1
        Me.LayoutControlItem1.OptionsTableLayoutItem.RowSpan = 2
        Me.LayoutControlItem1.Size = New System.Drawing.Size(719, 273)
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextVisible = False
        '
        'LayoutControlItem7
        '
        Me.LayoutControlItem7.Control = Me.GroupControl3
        Me.LayoutControlItem7.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem7.Name = "LayoutControlItem7"
        Me.LayoutControlItem7.OptionsTableLayoutItem.ColumnIndex = 1
        Me.LayoutControlItem7.Size = New System.Drawing.Size(670, 147)
        Me.LayoutControlItem7.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem7.TextVisible = False
        '
        'LayoutControlItem5
        '
        Me.LayoutControlItem5.Control = Me.GroupControl1
        Me.LayoutControlItem5.Location = New System.Drawing.Point(680, 0)
        Me.LayoutControlItem5.Name = "LayoutControlItem5"
        Me.LayoutControlItem5.OptionsTableLayoutItem.ColumnIndex = 2
        Me.LayoutControlItem5.Size = New System.Drawing.Size(719, 143)
        Me.LayoutControlItem5.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem5.TextVisible = False
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.GroupControl4
        Me.LayoutControlItem4.Location = New System.Drawing.Point(0, 157)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.OptionsTableLayoutItem.ColumnSpan = 2
        Me.LayoutControlItem4.OptionsTableLayoutItem.RowIndex = 1
        Me.LayoutControlItem4.Size = New System.Drawing.Size(670, 47)
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem4.TextVisible = False
        '
        'GroupControl4
        '
        Me.GroupControl4.Controls.Add(Me.btnOpen)
        Me.GroupControl4.Controls.Add(Me.btnSave)
        Me.GroupControl4.Controls.Add(Me.btnPrint)
        Me.GroupControl4.Location = New System.Drawing.Point(12, 169)
        Me.GroupControl4.Name = "GroupControl4"
        Me.GroupControl4.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.GroupControl4.Size = New System.Drawing.Size(666, 43)
        Me.GroupControl4.TabIndex = 22
        Me.GroupControl4.Text = "פעולות על המסמך המוצג"
        '
        'btnOpen
        '
        Me.btnOpen.ImageOptions.Image = CType(resources.GetObject("btnOpen.ImageOptions.Image"), System.Drawing.Image)
        Me.btnOpen.Location = New System.Drawing.Point(209, 18)
        Me.btnOpen.Name = "btnOpen"
        Me.btnOpen.Size = New System.Drawing.Size(96, 21)
        Me.btnOpen.TabIndex = 25
        Me.btnOpen.Text = "פתח"
        '
        'btnSave
        '
        Me.btnSave.ImageOptions.Image = CType(resources.GetObject("btnSave.ImageOptions.Image"), System.Drawing.Image)
        Me.btnSave.Location = New System.Drawing.Point(107, 18)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(96, 21)
        Me.btnSave.TabIndex = 24
        Me.btnSave.Text = "שמור"
        '
        'btnPrint
        '
        Me.btnPrint.ImageOptions.Image = CType(resources.GetObject("btnPrint.ImageOptions.Image"), System.Drawing.Image)
        Me.btnPrint.Location = New System.Drawing.Point(5, 18)
        Me.btnPrint.Name = "btnPrint"
        Me.btnPrint.Size = New System.Drawing.Size(96, 21)
        Me.btnPrint.TabIndex = 23
        Me.btnPrint.Text = "הדפס"
        '
        'SplitterItem1
        '
        Me.SplitterItem1.AllowHotTrack = True
        Me.SplitterItem1.Location = New System.Drawing.Point(680, 426)
        Me.SplitterItem1.Name = "SplitterItem1"
        Me.SplitterItem1.Size = New System.Drawing.Size(719, 10)
        '
        'SplitterItem2
        '
        Me.SplitterItem2.AllowHotTrack = True
        Me.SplitterItem2.Location = New System.Drawing.Point(670, 0)
        Me.SplitterItem2.Name = "SplitterItem2"
        Me.SplitterItem2.Size = New System.Drawing.Size(10, 576)
        '
        'SplitterItem3
        '
        Me.SplitterItem3.AllowHotTrack = True
        Me.SplitterItem3.Location = New System.Drawing.Point(670, 576)
        Me.SplitterItem3.Name = "SplitterItem3"
        Me.SplitterItem3.Size = New System.Drawing.Size(10, 50)
        '
        'SplitterItem4
        '
        Me.SplitterItem4.AllowHotTrack = True
        Me.SplitterItem4.Location = New System.Drawing.Point(680, 143)
        Me.SplitterItem4.Name = "SplitterItem4"
        Me.SplitterItem4.Size = New System.Drawing.Size(719, 10)
        '
        'SplitterItem5
        '
        Me.SplitterItem5.AllowHotTrack = True
        Me.SplitterItem5.Location = New System.Drawing.Point(0, 147)
        Me.SplitterItem5.Name = "SplitterItem5"
        Me.SplitterItem5.Size = New System.Drawing.Size(670, 10)
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.GroupControl4)
        Me.LayoutControl1.Controls.Add(Me.GroupControl1)
        Me.LayoutControl1.Controls.Add(Me.GroupControl3)
        Me.LayoutControl1.Controls.Add(Me.GridControl1)
        Me.LayoutControl1.Controls.Add(Me.TreeList1)
        Me.LayoutControl1.Controls.Add(Me.PdfViewer1)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Nullable(Of System.Drawing.Rectangle)(New System.Drawing.Rectangle(2085, 380, 789, 400))
        Me.LayoutControl1.OptionsCustomizationForm.ShowPropertyGrid = True
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(1419, 646)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'tmrRounds
        '
        Me.tmrRounds.Interval = 60000
        '
        'btnExit
        '
        Me.btnExit.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.btnExit.ForeColor = System.Drawing.Color.Crimson
        Me.btnExit.Image = CType(resources.GetObject("btnExit.Image"), System.Drawing.Image)
        Me.btnExit.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnExit.Location = New System.Drawing.Point(6, 24)
        Me.btnExit.Name = "btnExit"
        Me.btnExit.Size = New System.Drawing.Size(68, 23)
        Me.btnExit.TabIndex = 29
        Me.btnExit.Text = "יציאה"
        Me.btnExit.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnExit.UseVisualStyleBackColor = False
        '
        'RadialMenu1
        '
        Me.RadialMenu1.AutoExpand = True
        Me.RadialMenu1.BorderColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(0, Byte), Integer))
        Me.RadialMenu1.Glyph = CType(resources.GetObject("RadialMenu1.Glyph"), System.Drawing.Image)
        Me.RadialMenu1.LinksPersistInfo.AddRange(New DevExpress.XtraBars.LinkPersistInfo() {New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem1), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem2), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem3), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem9), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem4), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem5), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem6), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem7), New DevExpress.XtraBars.LinkPersistInfo(Me.BarButtonItem8)})
        Me.RadialMenu1.Manager = Me.BarManager1
        Me.RadialMenu1.MenuColor = System.Drawing.Color.Black
        Me.RadialMenu1.Name = "RadialMenu1"
        Me.RadialMenu1.SubMenuHoverColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(0, Byte), Integer))
        '
        'BarButtonItem1
        '
        Me.BarButtonItem1.Caption = "מסמכים"
        Me.BarButtonItem1.Id = 0
        Me.BarButtonItem1.ImageOptions.Image = CType(resources.GetObject("BarButtonItem1.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonItem1.ItemInMenuAppearance.Normal.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BarButtonItem1.ItemInMenuAppearance.Normal.Options.UseBackColor = True
        Me.BarButtonItem1.Name = "BarButtonItem1"
        '
        'BarButtonItem2
        '
        Me.BarButtonItem2.Caption = "מועדים"
        Me.BarButtonItem2.Id = 1
        Me.BarButtonItem2.ImageOptions.Image = CType(resources.GetObject("BarButtonItem2.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonItem2.ItemInMenuAppearance.Normal.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BarButtonItem2.ItemInMenuAppearance.Normal.Options.UseBackColor = True
        Me.BarButtonItem2.Name = "BarButtonItem2"
        '
        'BarButtonItem3
        '
        Me.BarButtonItem3.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check
        Me.BarButtonItem3.Caption = "טען תיקים ( Html )"
        Me.BarButtonItem3.Id = 2
        Me.BarButtonItem3.ImageOptions.Image = CType(resources.GetObject("BarButtonItem3.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonItem3.ItemInMenuAppearance.Normal.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BarButtonItem3.ItemInMenuAppearance.Normal.Options.UseBackColor = True
        Me.BarButtonItem3.Name = "BarButtonItem3"
        '
        'BarButtonItem9
        '
        Me.BarButtonItem9.ButtonStyle = DevExpress.XtraBars.BarButtonStyle.Check
        Me.BarButtonItem9.Caption = "טען תיקיים ( txt )"
        Me.BarButtonItem9.Id = 8
        Me.BarButtonItem9.ImageOptions.Image = CType(resources.GetObject("BarButtonItem9.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonItem9.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItem9.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.BarButtonItem9.ItemInMenuAppearance.Normal.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BarButtonItem9.ItemInMenuAppearance.Normal.Options.UseBackColor = True
        Me.BarButtonItem9.Name = "BarButtonItem9"
        '
        'BarButtonItem4
        '
        Me.BarButtonItem4.Caption = "תיק חדש"
        Me.BarButtonItem4.Id = 3
        Me.BarButtonItem4.ImageOptions.Image = CType(resources.GetObject("BarButtonItem4.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonItem4.ItemInMenuAppearance.Normal.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BarButtonItem4.ItemInMenuAppearance.Normal.Options.UseBackColor = True
        Me.BarButtonItem4.Name = "BarButtonItem4"
        '
        'BarButtonItem5
        '
        Me.BarButtonItem5.Caption = "הגדרות וכרטיס"
        Me.BarButtonItem5.Id = 4
        Me.BarButtonItem5.ImageOptions.Image = CType(resources.GetObject("BarButtonItem5.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonItem5.ItemInMenuAppearance.Normal.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BarButtonItem5.ItemInMenuAppearance.Normal.Options.UseBackColor = True
        Me.BarButtonItem5.Name = "BarButtonItem5"
        '
        'BarButtonItem6
        '
        Me.BarButtonItem6.Caption = "תאום"
        Me.BarButtonItem6.Id = 5
        Me.BarButtonItem6.ImageOptions.Image = CType(resources.GetObject("BarButtonItem6.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonItem6.ItemInMenuAppearance.Normal.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BarButtonItem6.ItemInMenuAppearance.Normal.Options.UseBackColor = True
        Me.BarButtonItem6.Name = "BarButtonItem6"
        '
        'BarButtonItem7
        '
        Me.BarButtonItem7.Caption = "חתימה"
        Me.BarButtonItem7.Id = 6
        Me.BarButtonItem7.ImageOptions.Image = CType(resources.GetObject("BarButtonItem7.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonItem7.ItemInMenuAppearance.Normal.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BarButtonItem7.ItemInMenuAppearance.Normal.Options.UseBackColor = True
        Me.BarButtonItem7.Name = "BarButtonItem7"
        '
        'BarButtonItem8
        '
        Me.BarButtonItem8.Caption = "עזרה"
        Me.BarButtonItem8.Id = 7
        Me.BarButtonItem8.ImageOptions.Image = CType(resources.GetObject("BarButtonItem8.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonItem8.ItemInMenuAppearance.Normal.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BarButtonItem8.ItemInMenuAppearance.Normal.Options.UseBackColor = True
        Me.BarButtonItem8.Name = "BarButtonItem8"
        '
        'BarManager1
        '
        Me.BarManager1.DockControls.Add(Me.barDockControlTop)
        Me.BarManager1.DockControls.Add(Me.barDockControlBottom)
        Me.BarManager1.DockControls.Add(Me.barDockControlLeft)
        Me.BarManager1.DockControls.Add(Me.barDockControlRight)
        Me.BarManager1.Form = Me
        Me.BarManager1.Items.AddRange(New DevExpress.XtraBars.BarItem() {Me.BarButtonItem1, Me.BarButtonItem2, Me.BarButtonItem3, Me.BarButtonItem4, Me.BarButtonItem5, Me.BarButtonItem6, Me.BarButtonItem7, Me.BarButtonItem8, Me.BarButtonItem9, Me.BarButtonItem10})
        Me.BarManager1.MaxItemId = 10
        '
        'barDockControlTop
        '
        Me.barDockControlTop.CausesValidation = False
        Me.barDockControlTop.Dock = System.Windows.Forms.DockStyle.Top
        Me.barDockControlTop.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlTop.Manager = Me.BarManager1
        Me.barDockControlTop.Size = New System.Drawing.Size(1419, 0)
        '
        'barDockControlBottom
        '
        Me.barDockControlBottom.CausesValidation = False
        Me.barDockControlBottom.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.barDockControlBottom.Location = New System.Drawing.Point(0, 646)
        Me.barDockControlBottom.Manager = Me.BarManager1
        Me.barDockControlBottom.Size = New System.Drawing.Size(1419, 0)
        '
        'barDockControlLeft
        '
        Me.barDockControlLeft.CausesValidation = False
        Me.barDockControlLeft.Dock = System.Windows.Forms.DockStyle.Left
        Me.barDockControlLeft.Location = New System.Drawing.Point(0, 0)
        Me.barDockControlLeft.Manager = Me.BarManager1
        Me.barDockControlLeft.Size = New System.Drawing.Size(0, 646)
        '
        'barDockControlRight
        '
        Me.barDockControlRight.CausesValidation = False
        Me.barDockControlRight.Dock = System.Windows.Forms.DockStyle.Right
        Me.barDockControlRight.Location = New System.Drawing.Point(1419, 0)
        Me.barDockControlRight.Manager = Me.BarManager1
        Me.barDockControlRight.Size = New System.Drawing.Size(0, 646)
        '
        'bgWorker
        '
        Me.bgWorker.WorkerReportsProgress = True
        Me.bgWorker.WorkerSupportsCancellation = True
        '
        'BarButtonItem10
        '
        Me.BarButtonItem10.Caption = "טען תיקים"
        Me.BarButtonItem10.Id = 9
        Me.BarButtonItem10.ImageOptions.Image = CType(resources.GetObject("BarButtonItem10.ImageOptions.Image"), System.Drawing.Image)
        Me.BarButtonItem10.ImageOptions.LargeImage = CType(resources.GetObject("BarButtonItem10.ImageOptions.LargeImage"), System.Drawing.Image)
        Me.BarButtonItem10.ItemInMenuAppearance.Normal.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BarButtonItem10.ItemInMenuAppearance.Normal.Options.UseBackColor = True
        Me.BarButtonItem10.Name = "BarButtonItem10"
        '
        'XtraForm1
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1419, 646)
        Me.Controls.Add(Me.LayoutControl1)
        Me.Controls.Add(Me.barDockControlLeft)
        Me.Controls.Add(Me.barDockControlRight)
        Me.Controls.Add(Me.barDockControlBottom)
        Me.Controls.Add(Me.barDockControlTop)
        Me.Name = "XtraForm1"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "CalleRa"
        CType(Me.CaseIdentificationBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.TreeList1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl3.ResumeLayout(False)
        Me.GroupControl3.PerformLayout()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        Me.GroupControl1.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl4.ResumeLayout(False)
        CType(Me.SplitterItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SplitterItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SplitterItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SplitterItem4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.SplitterItem5, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.BehaviorManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RadialMenu1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BarManager1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
End Namespace
