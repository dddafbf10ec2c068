Namespace CalleRa
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class DocsPad
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DocsPad))
        Me.DOCSBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        Me.imageCollection1 = New DevExpress.Utils.ImageCollection(Me.components)
        Me.BehaviorManager1 = New DevExpress.Utils.Behaviors.BehaviorManager(Me.components)
        Me.bgWorker = New System.ComponentModel.BackgroundWorker()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.GridControl2 = New DevExpress.XtraGrid.GridControl()
        Me.GridView2 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.colLakNum = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colSug1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colTik_Id = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colTik1 = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colCODE = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colF_NAME = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colL_NAME = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.GroupControl1 = New DevExpress.XtraEditors.GroupControl()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.txtLocation = New System.Windows.Forms.TextBox()
        Me.lblStatus = New System.Windows.Forms.Label()
        Me.btnStart = New System.Windows.Forms.Button()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.ColRowNumber = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colShortName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colTeur = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colSecTeur = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colRecieveDate = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.IconExtension = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colSubject = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colBody = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colStatus = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colPARTOF = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colMetapel = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colDocType = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colID = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colFullName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colCLIENT_NUM = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colTIK = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colNUM = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colSug = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colIDTik = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colDateCreated = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colDateUpdated = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colAuthor = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colLen = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colPersonal = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colAnswers = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colSource = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colLTName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colDateIn = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colDateAccessed = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colIsFixed = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colSAPAK = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colKATEGORY = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.RepositoryItemImageComboBox1 = New DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LOOKFORBindingSource = New System.Windows.Forms.BindingSource(Me.components)
        CType(Me.DOCSBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.imageCollection1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BehaviorManager1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.GridControl2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupControl1.SuspendLayout()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RepositoryItemImageComboBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LOOKFORBindingSource, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'DOCSBindingSource
        '
        Me.DOCSBindingSource.DataMember = "DOCS"
        '
        'imageCollection1
        '
        Me.imageCollection1.ImageStream = CType(resources.GetObject("imageCollection1.ImageStream"), DevExpress.Utils.ImageCollectionStreamer)
        Me.imageCollection1.Images.SetKeyName(0, "export_16x16.png")
        Me.imageCollection1.Images.SetKeyName(1, "exportfile_16x16.png")
        Me.imageCollection1.Images.SetKeyName(2, "exporttocsv_16x16.png")
        Me.imageCollection1.Images.SetKeyName(3, "exporttodoc_16x16.png")
        Me.imageCollection1.Images.SetKeyName(4, "exporttodocx_16x16.png")
        Me.imageCollection1.Images.SetKeyName(5, "exporttoepub_16x16.png")
        Me.imageCollection1.Images.SetKeyName(6, "exporttohtml_16x16.png")
        Me.imageCollection1.Images.SetKeyName(7, "exporttoimg_16x16.png")
        Me.imageCollection1.Images.SetKeyName(8, "exporttomht_16x16.png")
        Me.imageCollection1.Images.SetKeyName(9, "exporttoodt_16x16.png")
        Me.imageCollection1.Images.SetKeyName(10, "exporttopdf_16x16.png")
        Me.imageCollection1.Images.SetKeyName(11, "exporttortf_16x16.png")
        Me.imageCollection1.Images.SetKeyName(12, "exporttotxt_16x16.png")
        Me.imageCollection1.Images.SetKeyName(13, "exporttoxls_16x16.png")
        Me.imageCollection1.Images.SetKeyName(14, "exporttoxlsx_16x16.png")
        Me.imageCollection1.Images.SetKeyName(15, "exporttoxml_16x16.png")
        Me.imageCollection1.Images.SetKeyName(16, "exporttoxps_16x16.png")
        Me.imageCollection1.Images.SetKeyName(17, "inbox_16x16.png")
        Me.imageCollection1.Images.SetKeyName(18, "mail_16x16.png")
        Me.imageCollection1.Images.SetKeyName(19, "inserttablerowsbelow_16x16.png")
        Me.imageCollection1.Images.SetKeyName(20, "image_16x16.png")
        Me.imageCollection1.Images.SetKeyName(21, "runchartdesigner_16x16.png")
        Me.imageCollection1.Images.SetKeyName(22, "finishmerge_16x16.png")
        '
        'bgWorker
        '
        Me.bgWorker.WorkerReportsProgress = True
        Me.bgWorker.WorkerSupportsCancellation = True
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.GridControl2)
        Me.LayoutControl1.Controls.Add(Me.GroupControl1)
        Me.LayoutControl1.Controls.Add(Me.GridControl1)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(2575, 386, 450, 400)
        Me.LayoutControl1.OptionsView.RightToLeftMirroringApplied = True
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(1265, 666)
        Me.LayoutControl1.TabIndex = 5
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'GridControl2
        '
        Me.GridControl2.Location = New System.Drawing.Point(12, 67)
        Me.GridControl2.MainView = Me.GridView2
        Me.GridControl2.Name = "GridControl2"
        Me.GridControl2.Size = New System.Drawing.Size(1241, 270)
        Me.GridControl2.TabIndex = 6
        Me.GridControl2.UseEmbeddedNavigator = True
        Me.GridControl2.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView2})
        '
        'GridView2
        '
        Me.GridView2.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colLakNum, Me.colSug1, Me.colTik_Id, Me.colTik1, Me.colCODE, Me.colF_NAME, Me.colL_NAME})
        Me.GridView2.GridControl = Me.GridControl2
        Me.GridView2.GroupPanelText = "גרור לכאן כותרת של עמודה, על מנת לקבץ שורות לפי עמודה זו"
        Me.GridView2.Name = "GridView2"
        Me.GridView2.OptionsBehavior.Editable = False
        Me.GridView2.OptionsBehavior.ReadOnly = True
        Me.GridView2.OptionsCustomization.AllowFilter = False
        Me.GridView2.OptionsView.ShowAutoFilterRow = True
        Me.GridView2.OptionsView.ShowFilterPanelMode = DevExpress.XtraGrid.Views.Base.ShowFilterPanelMode.ShowAlways
        '
        'colLakNum
        '
        Me.colLakNum.Caption = "לקוח"
        Me.colLakNum.FieldName = "LakNum"
        Me.colLakNum.Name = "colLakNum"
        Me.colLakNum.Visible = True
        Me.colLakNum.VisibleIndex = 0
        Me.colLakNum.Width = 107
        '
        'colSug1
        '
        Me.colSug1.Caption = "סוג תיק"
        Me.colSug1.FieldName = "Sug"
        Me.colSug1.Name = "colSug1"
        Me.colSug1.Visible = True
        Me.colSug1.VisibleIndex = 1
        Me.colSug1.Width = 137
        '
        'colTik_Id
        '
        Me.colTik_Id.Caption = "תת סוג"
        Me.colTik_Id.FieldName = "Tik_Id"
        Me.colTik_Id.Name = "colTik_Id"
        Me.colTik_Id.Visible = True
        Me.colTik_Id.VisibleIndex = 2
        Me.colTik_Id.Width = 136
        '
        'colTik1
        '
        Me.colTik1.Caption = "תיק"
        Me.colTik1.FieldName = "Tik"
        Me.colTik1.Name = "colTik1"
        Me.colTik1.Visible = True
        Me.colTik1.VisibleIndex = 3
        Me.colTik1.Width = 120
        '
        'colCODE
        '
        Me.colCODE.FieldName = "CODE"
        Me.colCODE.Name = "colCODE"
        '
        'colF_NAME
        '
        Me.colF_NAME.Caption = "שם פרטי"
        Me.colF_NAME.FieldName = "F_NAME"
        Me.colF_NAME.Name = "colF_NAME"
        Me.colF_NAME.Visible = True
        Me.colF_NAME.VisibleIndex = 4
        Me.colF_NAME.Width = 361
        '
        'colL_NAME
        '
        Me.colL_NAME.Caption = "שם משפחה"
        Me.colL_NAME.FieldName = "L_NAME"
        Me.colL_NAME.Name = "colL_NAME"
        Me.colL_NAME.Visible = True
        Me.colL_NAME.VisibleIndex = 5
        Me.colL_NAME.Width = 376
        '
        'GroupControl1
        '
        Me.GroupControl1.Controls.Add(Me.btnCancel)
        Me.GroupControl1.Controls.Add(Me.txtLocation)
        Me.GroupControl1.Controls.Add(Me.lblStatus)
        Me.GroupControl1.Controls.Add(Me.btnStart)
        Me.GroupControl1.Location = New System.Drawing.Point(12, 12)
        Me.GroupControl1.Name = "GroupControl1"
        Me.GroupControl1.Size = New System.Drawing.Size(1241, 51)
        Me.GroupControl1.TabIndex = 11
        Me.GroupControl1.Text = "רענון נתונים ללוח המסמכים"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(5, 20)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 23)
        Me.btnCancel.TabIndex = 13
        Me.btnCancel.Text = "עצור רענון"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'txtLocation
        '
        Me.txtLocation.Location = New System.Drawing.Point(86, 22)
        Me.txtLocation.Name = "txtLocation"
        Me.txtLocation.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtLocation.Size = New System.Drawing.Size(334, 21)
        Me.txtLocation.TabIndex = 12
        '
        'lblStatus
        '
        Me.lblStatus.AutoSize = True
        Me.lblStatus.Location = New System.Drawing.Point(437, 27)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.lblStatus.Size = New System.Drawing.Size(31, 13)
        Me.lblStatus.TabIndex = 11
        Me.lblStatus.Text = "Start"
        '
        'btnStart
        '
        Me.btnStart.Location = New System.Drawing.Point(1089, 23)
        Me.btnStart.Name = "btnStart"
        Me.btnStart.Size = New System.Drawing.Size(135, 20)
        Me.btnStart.TabIndex = 10
        Me.btnStart.Text = "רענן רישום מסמכים"
        Me.btnStart.UseVisualStyleBackColor = True
        '
        'GridControl1
        '
        Me.GridControl1.Anchor = System.Windows.Forms.AnchorStyles.None
        Me.GridControl1.DataSource = Me.DOCSBindingSource
        Me.GridControl1.EmbeddedNavigator.Buttons.Append.Visible = False
        Me.GridControl1.EmbeddedNavigator.Buttons.CancelEdit.Visible = False
        Me.GridControl1.Location = New System.Drawing.Point(12, 341)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.RepositoryItems.AddRange(New DevExpress.XtraEditors.Repository.RepositoryItem() {Me.RepositoryItemImageComboBox1})
        Me.GridControl1.Size = New System.Drawing.Size(1241, 313)
        Me.GridControl1.TabIndex = 5
        Me.GridControl1.UseEmbeddedNavigator = True
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.ColRowNumber, Me.colShortName, Me.colTeur, Me.colSecTeur, Me.colRecieveDate, Me.IconExtension, Me.colSubject, Me.colBody, Me.colStatus, Me.colPARTOF, Me.colMetapel, Me.colDocType, Me.colID, Me.colFullName, Me.colCLIENT_NUM, Me.colTIK, Me.colNUM, Me.colSug, Me.colIDTik, Me.colDateCreated, Me.colDateUpdated, Me.colAuthor, Me.colLen, Me.colPersonal, Me.colAnswers, Me.colSource, Me.colLTName, Me.colDateIn, Me.colDateAccessed, Me.colIsFixed, Me.colSAPAK, Me.colKATEGORY})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.GroupPanelText = "גרור לכאן כותרת של עמודה, על מנת לקבץ שורות לפי עמודה זו"
        Me.GridView1.GroupSummary.AddRange(New DevExpress.XtraGrid.GridSummaryItem() {New DevExpress.XtraGrid.GridGroupSummaryItem(DevExpress.Data.SummaryItemType.Count, "CLIENT_NUM", Nothing, "(כמות מסמכים={0})")})
        Me.GridView1.HorzScrollVisibility = DevExpress.XtraGrid.Views.Base.ScrollVisibility.Always
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsBehavior.AllowAddRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridView1.OptionsBehavior.AllowDeleteRows = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridView1.OptionsBehavior.AutoExpandAllGroups = True
        Me.GridView1.OptionsBehavior.EditingMode = DevExpress.XtraGrid.Views.Grid.GridEditingMode.EditForm
        Me.GridView1.OptionsBehavior.FocusLeaveOnTab = True
        Me.GridView1.OptionsCustomization.AllowRowSizing = True
        Me.GridView1.OptionsDetail.AllowOnlyOneMasterRowExpanded = True
        Me.GridView1.OptionsEditForm.ShowOnDoubleClick = DevExpress.Utils.DefaultBoolean.[False]
        Me.GridView1.OptionsFilter.UseNewCustomFilterDialog = True
        Me.GridView1.OptionsFind.AlwaysVisible = True
        Me.GridView1.OptionsFind.FindNullPrompt = "קלוט טקסט חופשי לחיפוש ..."
        Me.GridView1.OptionsView.AllowHtmlDrawHeaders = True
        Me.GridView1.OptionsView.ColumnAutoWidth = False
        Me.GridView1.OptionsView.EnableAppearanceEvenRow = True
        Me.GridView1.OptionsView.EnableAppearanceOddRow = True
        Me.GridView1.OptionsView.RowAutoHeight = True
        Me.GridView1.OptionsView.ShowAutoFilterRow = True
        Me.GridView1.OptionsView.ShowPreviewRowLines = DevExpress.Utils.DefaultBoolean.[True]
        Me.GridView1.SortInfo.AddRange(New DevExpress.XtraGrid.Columns.GridColumnSortInfo() {New DevExpress.XtraGrid.Columns.GridColumnSortInfo(Me.colShortName, DevExpress.Data.ColumnSortOrder.Ascending)})
        '
        'ColRowNumber
        '
        Me.ColRowNumber.Caption = "סד'"
        Me.ColRowNumber.FieldName = "ColRowNumber"
        Me.ColRowNumber.Name = "ColRowNumber"
        Me.ColRowNumber.OptionsColumn.AllowEdit = False
        Me.ColRowNumber.OptionsColumn.ReadOnly = True
        Me.ColRowNumber.UnboundType = DevExpress.Data.UnboundColumnType.[String]
        Me.ColRowNumber.Visible = True
        Me.ColRowNumber.VisibleIndex = 0
        '
        'colShortName
        '
        Me.colShortName.Caption = "שם המסמך"
        Me.colShortName.FieldName = "ShortName"
        Me.colShortName.MinWidth = 120
        Me.colShortName.Name = "colShortName"
        Me.colShortName.OptionsColumn.AllowEdit = False
        Me.colShortName.OptionsColumn.ReadOnly = True
        Me.colShortName.Visible = True
        Me.colShortName.VisibleIndex = 2
        Me.colShortName.Width = 158
        '
        'colTeur
        '
        Me.colTeur.Caption = "תאור"
        Me.colTeur.FieldName = "Teur"
        Me.colTeur.MinWidth = 120
        Me.colTeur.Name = "colTeur"
        Me.colTeur.OptionsEditForm.StartNewRow = True
        Me.colTeur.Visible = True
        Me.colTeur.VisibleIndex = 3
        Me.colTeur.Width = 171
        '
        'colSecTeur
        '
        Me.colSecTeur.Caption = "תאור משני"
        Me.colSecTeur.FieldName = "SecTeur"
        Me.colSecTeur.MinWidth = 120
        Me.colSecTeur.Name = "colSecTeur"
        Me.colSecTeur.Visible = True
        Me.colSecTeur.VisibleIndex = 4
        Me.colSecTeur.Width = 164
        '
        'colRecieveDate
        '
        Me.colRecieveDate.Caption = "ת.במשרד"
        Me.colRecieveDate.FieldName = "RecieveDate"
        Me.colRecieveDate.Name = "colRecieveDate"
        Me.colRecieveDate.Visible = True
        Me.colRecieveDate.VisibleIndex = 5
        Me.colRecieveDate.Width = 126
        '
        'IconExtension
        '
        Me.IconExtension.Caption = "סוג"
        Me.IconExtension.FieldName = "IconExtension"
        Me.IconExtension.Name = "IconExtension"
        Me.IconExtension.OptionsColumn.AllowEdit = False
        Me.IconExtension.OptionsColumn.ReadOnly = True
        Me.IconExtension.OptionsEditForm.UseEditorColRowSpan = False
        Me.IconExtension.UnboundType = DevExpress.Data.UnboundColumnType.[Object]
        Me.IconExtension.Visible = True
        Me.IconExtension.VisibleIndex = 6
        '
        'colSubject
        '
        Me.colSubject.Caption = "נושא"
        Me.colSubject.FieldName = "Subject"
        Me.colSubject.Name = "colSubject"
        Me.colSubject.OptionsEditForm.ColumnSpan = 3
        Me.colSubject.OptionsEditForm.StartNewRow = True
        Me.colSubject.OptionsEditForm.UseEditorColRowSpan = False
        Me.colSubject.Visible = True
        Me.colSubject.VisibleIndex = 7
        Me.colSubject.Width = 149
        '
        'colBody
        '
        Me.colBody.Caption = "פרטים"
        Me.colBody.FieldName = "Body"
        Me.colBody.Name = "colBody"
        Me.colBody.OptionsEditForm.ColumnSpan = 3
        Me.colBody.OptionsEditForm.RowSpan = 3
        Me.colBody.OptionsEditForm.StartNewRow = True
        Me.colBody.OptionsEditForm.UseEditorColRowSpan = False
        Me.colBody.Visible = True
        Me.colBody.VisibleIndex = 8
        Me.colBody.Width = 153
        '
        'colStatus
        '
        Me.colStatus.Caption = "סטטוס"
        Me.colStatus.FieldName = "Status"
        Me.colStatus.Name = "colStatus"
        Me.colStatus.Visible = True
        Me.colStatus.VisibleIndex = 12
        Me.colStatus.Width = 84
        '
        'colPARTOF
        '
        Me.colPARTOF.Caption = "מקור המסמך"
        Me.colPARTOF.FieldName = "PARTOF"
        Me.colPARTOF.Name = "colPARTOF"
        Me.colPARTOF.Visible = True
        Me.colPARTOF.VisibleIndex = 14
        Me.colPARTOF.Width = 62
        '
        'colMetapel
        '
        Me.colMetapel.Caption = "מטפל"
        Me.colMetapel.FieldName = "Metapel"
        Me.colMetapel.MinWidth = 100
        Me.colMetapel.Name = "colMetapel"
        Me.colMetapel.OptionsEditForm.StartNewRow = True
        Me.colMetapel.Visible = True
        Me.colMetapel.VisibleIndex = 9
        Me.colMetapel.Width = 100
        '
        'colDocType
        '
        Me.colDocType.Caption = "סוג"
        Me.colDocType.FieldName = "DocType"
        Me.colDocType.Name = "colDocType"
        Me.colDocType.Width = 46
        '
        'colID
        '
        Me.colID.FieldName = "ID"
        Me.colID.Name = "colID"
        Me.colID.OptionsColumn.AllowEdit = False
        Me.colID.OptionsColumn.AllowFocus = False
        Me.colID.Width = 41
        '
        'colFullName
        '
        Me.colFullName.Caption = "שם מלא"
        Me.colFullName.FieldName = "FullName"
        Me.colFullName.Name = "colFullName"
        Me.colFullName.OptionsColumn.AllowEdit = False
        Me.colFullName.OptionsColumn.ReadOnly = True
        Me.colFullName.Width = 20
        '
        'colCLIENT_NUM
        '
        Me.colCLIENT_NUM.Caption = "לקוח"
        Me.colCLIENT_NUM.FieldName = "CLIENT_NUM"
        Me.colCLIENT_NUM.MinWidth = 120
        Me.colCLIENT_NUM.Name = "colCLIENT_NUM"
        Me.colCLIENT_NUM.OptionsColumn.AllowEdit = False
        Me.colCLIENT_NUM.OptionsColumn.AllowMove = False
        Me.colCLIENT_NUM.OptionsColumn.FixedWidth = True
        Me.colCLIENT_NUM.OptionsColumn.ReadOnly = True
        Me.colCLIENT_NUM.Visible = True
        Me.colCLIENT_NUM.VisibleIndex = 1
        Me.colCLIENT_NUM.Width = 120
        '
        'colTIK
        '
        Me.colTIK.Caption = "תיק"
        Me.colTIK.FieldName = "TIK"
        Me.colTIK.MinWidth = 60
        Me.colTIK.Name = "colTIK"
        Me.colTIK.OptionsColumn.AllowEdit = False
        Me.colTIK.OptionsColumn.ReadOnly = True
        Me.colTIK.Visible = True
        Me.colTIK.VisibleIndex = 10
        Me.colTIK.Width = 60
        '
        'colNUM
        '
        Me.colNUM.Caption = "קוד נוסף"
        Me.colNUM.FieldName = "NUM"
        Me.colNUM.MinWidth = 120
        Me.colNUM.Name = "colNUM"
        Me.colNUM.OptionsColumn.AllowEdit = False
        Me.colNUM.OptionsColumn.ReadOnly = True
        Me.colNUM.Visible = True
        Me.colNUM.VisibleIndex = 11
        Me.colNUM.Width = 120
        '
        'colSug
        '
        Me.colSug.FieldName = "Sug"
        Me.colSug.Name = "colSug"
        Me.colSug.OptionsColumn.AllowEdit = False
        Me.colSug.OptionsColumn.ReadOnly = True
        Me.colSug.Width = 20
        '
        'colIDTik
        '
        Me.colIDTik.FieldName = "IDTik"
        Me.colIDTik.Name = "colIDTik"
        Me.colIDTik.OptionsColumn.AllowEdit = False
        Me.colIDTik.OptionsColumn.ReadOnly = True
        Me.colIDTik.Width = 20
        '
        'colDateCreated
        '
        Me.colDateCreated.Caption = "ת.יצירה"
        Me.colDateCreated.FieldName = "DateCreated"
        Me.colDateCreated.Name = "colDateCreated"
        Me.colDateCreated.OptionsColumn.AllowEdit = False
        Me.colDateCreated.OptionsColumn.ReadOnly = True
        Me.colDateCreated.Width = 101
        '
        'colDateUpdated
        '
        Me.colDateUpdated.Caption = "ת.עדכון"
        Me.colDateUpdated.FieldName = "DateUpdated"
        Me.colDateUpdated.Name = "colDateUpdated"
        Me.colDateUpdated.OptionsColumn.AllowEdit = False
        Me.colDateUpdated.OptionsColumn.ReadOnly = True
        Me.colDateUpdated.Width = 99
        '
        'colAuthor
        '
        Me.colAuthor.FieldName = "Author"
        Me.colAuthor.Name = "colAuthor"
        Me.colAuthor.OptionsColumn.AllowEdit = False
        Me.colAuthor.OptionsColumn.ReadOnly = True
        Me.colAuthor.Width = 20
        '
        'colLen
        '
        Me.colLen.FieldName = "Len"
        Me.colLen.Name = "colLen"
        Me.colLen.Width = 20
        '
        'colPersonal
        '
        Me.colPersonal.FieldName = "Personal"
        Me.colPersonal.Name = "colPersonal"
        Me.colPersonal.Width = 20
        '
        'colAnswers
        '
        Me.colAnswers.FieldName = "Answers"
        Me.colAnswers.Name = "colAnswers"
        Me.colAnswers.Width = 74
        '
        'colSource
        '
        Me.colSource.Caption = "מיותר"
        Me.colSource.FieldName = "Source"
        Me.colSource.Name = "colSource"
        Me.colSource.Width = 103
        '
        'colLTName
        '
        Me.colLTName.Caption = "שם התיק"
        Me.colLTName.FieldName = "LTName"
        Me.colLTName.Name = "colLTName"
        Me.colLTName.OptionsColumn.AllowEdit = False
        Me.colLTName.OptionsColumn.ReadOnly = True
        Me.colLTName.Visible = True
        Me.colLTName.VisibleIndex = 13
        Me.colLTName.Width = 139
        '
        'colDateIn
        '
        Me.colDateIn.Caption = "ת.קליטה"
        Me.colDateIn.FieldName = "DateIn"
        Me.colDateIn.Name = "colDateIn"
        Me.colDateIn.OptionsColumn.AllowEdit = False
        Me.colDateIn.OptionsColumn.ReadOnly = True
        Me.colDateIn.Width = 81
        '
        'colDateAccessed
        '
        Me.colDateAccessed.FieldName = "DateAccessed"
        Me.colDateAccessed.Name = "colDateAccessed"
        Me.colDateAccessed.OptionsColumn.AllowEdit = False
        Me.colDateAccessed.OptionsColumn.ReadOnly = True
        Me.colDateAccessed.Width = 70
        '
        'colIsFixed
        '
        Me.colIsFixed.FieldName = "IsFixed"
        Me.colIsFixed.Name = "colIsFixed"
        Me.colIsFixed.Width = 42
        '
        'colSAPAK
        '
        Me.colSAPAK.FieldName = "SAPAK"
        Me.colSAPAK.Name = "colSAPAK"
        Me.colSAPAK.OptionsColumn.AllowEdit = False
        Me.colSAPAK.OptionsColumn.ReadOnly = True
        Me.colSAPAK.Width = 20
        '
        'colKATEGORY
        '
        Me.colKATEGORY.Caption = "קטגוריה"
        Me.colKATEGORY.FieldName = "KATEGORY"
        Me.colKATEGORY.Name = "colKATEGORY"
        Me.colKATEGORY.Width = 111
        '
        'RepositoryItemImageComboBox1
        '
        Me.RepositoryItemImageComboBox1.AutoHeight = False
        Me.RepositoryItemImageComboBox1.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.RepositoryItemImageComboBox1.Name = "RepositoryItemImageComboBox1"
        Me.RepositoryItemImageComboBox1.SmallImages = Me.imageCollection1
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.LayoutControlItem2, Me.LayoutControlItem3})
        Me.LayoutControlGroup1.Name = "Root"
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(1265, 666)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.GridControl1
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 329)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.OptionsTableLayoutItem.RowIndex = 2
        Me.LayoutControlItem1.Size = New System.Drawing.Size(1245, 317)
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextVisible = False
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.GroupControl1
        Me.LayoutControlItem2.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.Size = New System.Drawing.Size(1245, 55)
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem2.TextVisible = False
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.GridControl2
        Me.LayoutControlItem3.Location = New System.Drawing.Point(0, 55)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.OptionsTableLayoutItem.RowIndex = 1
        Me.LayoutControlItem3.Size = New System.Drawing.Size(1245, 274)
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem3.TextVisible = False
        '
        'LOOKFORBindingSource
        '
        Me.LOOKFORBindingSource.DataMember = "LOOKFOR"
        '
        'DocsPad
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1265, 666)
        Me.Controls.Add(Me.LayoutControl1)
        Me.Name = "DocsPad"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Text = "לוח מסמכים"
        CType(Me.DOCSBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.imageCollection1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BehaviorManager1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.GridControl2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GroupControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupControl1.ResumeLayout(False)
        Me.GroupControl1.PerformLayout()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RepositoryItemImageComboBox1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LOOKFORBindingSource, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents DOCSBindingSource As BindingSource
    Friend WithEvents BehaviorManager1 As DevExpress.Utils.Behaviors.BehaviorManager
    Friend WithEvents bgWorker As System.ComponentModel.BackgroundWorker
    Private WithEvents imageCollection1 As DevExpress.Utils.ImageCollection
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents GridControl2 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView2 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents GroupControl1 As DevExpress.XtraEditors.GroupControl
    Friend WithEvents btnCancel As Button
    Friend WithEvents txtLocation As TextBox
    Friend WithEvents lblStatus As Label
    Friend WithEvents btnStart As Button
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents ColRowNumber As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colShortName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colTeur As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colSecTeur As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colRecieveDate As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents IconExtension As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colSubject As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colBody As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colStatus As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colPARTOF As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colMetapel As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colDocType As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colID As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colFullName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colCLIENT_NUM As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colTIK As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colNUM As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colSug As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colIDTik As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colDateCreated As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colDateUpdated As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colAuthor As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colLen As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colPersonal As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colAnswers As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colSource As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colLTName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colDateIn As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colDateAccessed As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colIsFixed As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colSAPAK As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colKATEGORY As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents RepositoryItemImageComboBox1 As DevExpress.XtraEditors.Repository.RepositoryItemImageComboBox
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LOOKFORBindingSource As BindingSource
    Friend WithEvents colLakNum As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colSug1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colTik_Id As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colTik1 As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colCODE As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colF_NAME As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colL_NAME As DevExpress.XtraGrid.Columns.GridColumn
End Class
End Namespace
