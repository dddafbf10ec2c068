Namespace CalleRa
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class XtraForm3
    Inherits DevExpress.XtraEditors.XtraForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim ColumnDefinition1 As DevExpress.XtraLayout.ColumnDefinition = New DevExpress.XtraLayout.ColumnDefinition()
        Dim ColumnDefinition2 As DevExpress.XtraLayout.ColumnDefinition = New DevExpress.XtraLayout.ColumnDefinition()
        Dim ColumnDefinition3 As DevExpress.XtraLayout.ColumnDefinition = New DevExpress.XtraLayout.ColumnDefinition()
        Dim RowDefinition1 As DevExpress.XtraLayout.RowDefinition = New DevExpress.XtraLayout.RowDefinition()
        Dim RowDefinition2 As DevExpress.XtraLayout.RowDefinition = New DevExpress.XtraLayout.RowDefinition()
        Me.LayoutControl1 = New DevExpress.XtraLayout.LayoutControl()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.DateEdit2 = New DevExpress.XtraEditors.DateEdit()
        Me.DateEdit1 = New DevExpress.XtraEditors.DateEdit()
        Me.GridControl1 = New DevExpress.XtraGrid.GridControl()
        Me.GridView1 = New DevExpress.XtraGrid.Views.Grid.GridView()
        Me.colCounter = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colSittingDate = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colSittingTime = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colCourtName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colJudgeName = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colCaseDisplayIdentifier = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colSittingTypeID = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colRemarkSittingType = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colSittingActivityStatusID = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colSittingRejectionReasonID = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colCourtID = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colPrimeID = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colRequestID = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colRequestDate = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colImportID = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.colSittingID = New DevExpress.XtraGrid.Columns.GridColumn()
        Me.LayoutControlGroup1 = New DevExpress.XtraLayout.LayoutControlGroup()
        Me.LayoutControlItem1 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem2 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem3 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.LayoutControlItem4 = New DevExpress.XtraLayout.LayoutControlItem()
        Me.colTikName = New DevExpress.XtraGrid.Columns.GridColumn()
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.LayoutControl1.SuspendLayout()
        CType(Me.DateEdit2.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DateEdit2.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DateEdit1.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DateEdit1.Properties, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LayoutControl1
        '
        Me.LayoutControl1.Controls.Add(Me.btnRefresh)
        Me.LayoutControl1.Controls.Add(Me.DateEdit2)
        Me.LayoutControl1.Controls.Add(Me.DateEdit1)
        Me.LayoutControl1.Controls.Add(Me.GridControl1)
        Me.LayoutControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LayoutControl1.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControl1.Name = "LayoutControl1"
        Me.LayoutControl1.OptionsCustomizationForm.DesignTimeCustomizationFormPositionAndSize = New System.Drawing.Rectangle(828, 101, 450, 400)
        Me.LayoutControl1.OptionsView.RightToLeftMirroringApplied = True
        Me.LayoutControl1.Root = Me.LayoutControlGroup1
        Me.LayoutControl1.Size = New System.Drawing.Size(927, 585)
        Me.LayoutControl1.TabIndex = 0
        Me.LayoutControl1.Text = "LayoutControl1"
        '
        'btnRefresh
        '
        Me.btnRefresh.Location = New System.Drawing.Point(12, 12)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(503, 21)
        Me.btnRefresh.TabIndex = 7
        Me.btnRefresh.Text = "רענן תוצאות"
        Me.btnRefresh.UseVisualStyleBackColor = True
        '
        'DateEdit2
        '
        Me.DateEdit2.EditValue = Nothing
        Me.DateEdit2.Location = New System.Drawing.Point(519, 12)
        Me.DateEdit2.Name = "DateEdit2"
        Me.DateEdit2.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.DateEdit2.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.DateEdit2.Size = New System.Drawing.Size(141, 20)
        Me.DateEdit2.StyleController = Me.LayoutControl1
        Me.DateEdit2.TabIndex = 6
        '
        'DateEdit1
        '
        Me.DateEdit1.EditValue = Nothing
        Me.DateEdit1.Location = New System.Drawing.Point(719, 12)
        Me.DateEdit1.Name = "DateEdit1"
        Me.DateEdit1.Properties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.DateEdit1.Properties.CalendarTimeProperties.Buttons.AddRange(New DevExpress.XtraEditors.Controls.EditorButton() {New DevExpress.XtraEditors.Controls.EditorButton(DevExpress.XtraEditors.Controls.ButtonPredefines.Combo)})
        Me.DateEdit1.Size = New System.Drawing.Size(141, 20)
        Me.DateEdit1.StyleController = Me.LayoutControl1
        Me.DateEdit1.TabIndex = 5
        '
        'GridControl1
        '
        Me.GridControl1.Location = New System.Drawing.Point(12, 37)
        Me.GridControl1.MainView = Me.GridView1
        Me.GridControl1.Name = "GridControl1"
        Me.GridControl1.Size = New System.Drawing.Size(903, 536)
        Me.GridControl1.TabIndex = 4
        Me.GridControl1.UseEmbeddedNavigator = True
        Me.GridControl1.ViewCollection.AddRange(New DevExpress.XtraGrid.Views.Base.BaseView() {Me.GridView1})
        '
        'GridView1
        '
        Me.GridView1.Columns.AddRange(New DevExpress.XtraGrid.Columns.GridColumn() {Me.colCounter, Me.colSittingDate, Me.colSittingTime, Me.colCourtName, Me.colJudgeName, Me.colCaseDisplayIdentifier, Me.colTikName, Me.colSittingTypeID, Me.colRemarkSittingType, Me.colSittingActivityStatusID, Me.colSittingRejectionReasonID, Me.colCourtID, Me.colPrimeID, Me.colRequestID, Me.colRequestDate, Me.colImportID, Me.colSittingID})
        Me.GridView1.GridControl = Me.GridControl1
        Me.GridView1.Name = "GridView1"
        Me.GridView1.OptionsView.ShowAutoFilterRow = True
        '
        'colCounter
        '
        Me.colCounter.Caption = "סידורי"
        Me.colCounter.FieldName = "colCounter"
        Me.colCounter.Name = "colCounter"
        Me.colCounter.OptionsColumn.AllowEdit = False
        Me.colCounter.Visible = True
        Me.colCounter.VisibleIndex = 0
        Me.colCounter.Width = 52
        '
        'colSittingDate
        '
        Me.colSittingDate.Caption = "תאריך דיון"
        Me.colSittingDate.FieldName = "SittingDate"
        Me.colSittingDate.Name = "colSittingDate"
        Me.colSittingDate.OptionsColumn.AllowEdit = False
        Me.colSittingDate.Visible = True
        Me.colSittingDate.VisibleIndex = 1
        Me.colSittingDate.Width = 81
        '
        'colSittingTime
        '
        Me.colSittingTime.Caption = "שעה"
        Me.colSittingTime.FieldName = "SittingTime"
        Me.colSittingTime.Name = "colSittingTime"
        Me.colSittingTime.OptionsColumn.AllowEdit = False
        Me.colSittingTime.Visible = True
        Me.colSittingTime.VisibleIndex = 2
        Me.colSittingTime.Width = 49
        '
        'colCourtName
        '
        Me.colCourtName.Caption = "בית משפט"
        Me.colCourtName.FieldName = "colCourtName"
        Me.colCourtName.Name = "colCourtName"
        Me.colCourtName.OptionsColumn.AllowEdit = False
        Me.colCourtName.Visible = True
        Me.colCourtName.VisibleIndex = 3
        Me.colCourtName.Width = 108
        '
        'colJudgeName
        '
        Me.colJudgeName.Caption = "השופט/ת"
        Me.colJudgeName.FieldName = "JudgeName"
        Me.colJudgeName.Name = "colJudgeName"
        Me.colJudgeName.OptionsColumn.AllowEdit = False
        Me.colJudgeName.Visible = True
        Me.colJudgeName.VisibleIndex = 4
        Me.colJudgeName.Width = 92
        '
        'colCaseDisplayIdentifier
        '
        Me.colCaseDisplayIdentifier.Caption = "תיק"
        Me.colCaseDisplayIdentifier.FieldName = "CaseDisplayIdentifier"
        Me.colCaseDisplayIdentifier.Name = "colCaseDisplayIdentifier"
        Me.colCaseDisplayIdentifier.OptionsColumn.AllowEdit = False
        Me.colCaseDisplayIdentifier.Visible = True
        Me.colCaseDisplayIdentifier.VisibleIndex = 5
        Me.colCaseDisplayIdentifier.Width = 97
        '
        'colSittingTypeID
        '
        Me.colSittingTypeID.Caption = "סיווג"
        Me.colSittingTypeID.FieldName = "colSittingTypeID"
        Me.colSittingTypeID.Name = "colSittingTypeID"
        Me.colSittingTypeID.OptionsColumn.AllowEdit = False
        Me.colSittingTypeID.Visible = True
        Me.colSittingTypeID.VisibleIndex = 7
        Me.colSittingTypeID.Width = 50
        '
        'colRemarkSittingType
        '
        Me.colRemarkSittingType.Caption = "הערה"
        Me.colRemarkSittingType.FieldName = "RemarkSittingType"
        Me.colRemarkSittingType.Name = "colRemarkSittingType"
        Me.colRemarkSittingType.OptionsColumn.AllowEdit = False
        Me.colRemarkSittingType.Visible = True
        Me.colRemarkSittingType.VisibleIndex = 8
        Me.colRemarkSittingType.Width = 50
        '
        'colSittingActivityStatusID
        '
        Me.colSittingActivityStatusID.Caption = "סטטוס"
        Me.colSittingActivityStatusID.FieldName = "colSittingActivityStatusID"
        Me.colSittingActivityStatusID.Name = "colSittingActivityStatusID"
        Me.colSittingActivityStatusID.OptionsColumn.AllowEdit = False
        Me.colSittingActivityStatusID.Visible = True
        Me.colSittingActivityStatusID.VisibleIndex = 9
        Me.colSittingActivityStatusID.Width = 50
        '
        'colSittingRejectionReasonID
        '
        Me.colSittingRejectionReasonID.Caption = "סיבת דחיה"
        Me.colSittingRejectionReasonID.FieldName = "SittingRejectionReasonID"
        Me.colSittingRejectionReasonID.Name = "colSittingRejectionReasonID"
        Me.colSittingRejectionReasonID.OptionsColumn.AllowEdit = False
        Me.colSittingRejectionReasonID.Width = 81
        '
        'colCourtID
        '
        Me.colCourtID.Caption = "בימ""ש"
        Me.colCourtID.FieldName = "CourtID"
        Me.colCourtID.Name = "colCourtID"
        Me.colCourtID.OptionsColumn.AllowEdit = False
        Me.colCourtID.Width = 81
        '
        'colPrimeID
        '
        Me.colPrimeID.FieldName = "PrimeID"
        Me.colPrimeID.Name = "colPrimeID"
        '
        'colRequestID
        '
        Me.colRequestID.FieldName = "RequestID"
        Me.colRequestID.Name = "colRequestID"
        '
        'colRequestDate
        '
        Me.colRequestDate.Caption = "ת. הורדה"
        Me.colRequestDate.FieldName = "RequestDate"
        Me.colRequestDate.Name = "colRequestDate"
        Me.colRequestDate.Visible = True
        Me.colRequestDate.VisibleIndex = 10
        Me.colRequestDate.Width = 90
        '
        'colImportID
        '
        Me.colImportID.FieldName = "ImportID"
        Me.colImportID.Name = "colImportID"
        '
        'colSittingID
        '
        Me.colSittingID.FieldName = "SittingID"
        Me.colSittingID.Name = "colSittingID"
        '
        'LayoutControlGroup1
        '
        Me.LayoutControlGroup1.EnableIndentsWithoutBorders = DevExpress.Utils.DefaultBoolean.[True]
        Me.LayoutControlGroup1.GroupBordersVisible = False
        Me.LayoutControlGroup1.Items.AddRange(New DevExpress.XtraLayout.BaseLayoutItem() {Me.LayoutControlItem1, Me.LayoutControlItem2, Me.LayoutControlItem3, Me.LayoutControlItem4})
        Me.LayoutControlGroup1.LayoutMode = DevExpress.XtraLayout.Utils.LayoutMode.Table
        Me.LayoutControlGroup1.Name = "Root"
        ColumnDefinition1.SizeType = System.Windows.Forms.SizeType.AutoSize
        ColumnDefinition1.Width = 507.0R
        ColumnDefinition2.SizeType = System.Windows.Forms.SizeType.Absolute
        ColumnDefinition2.Width = 200.0R
        ColumnDefinition3.SizeType = System.Windows.Forms.SizeType.Absolute
        ColumnDefinition3.Width = 200.0R
        Me.LayoutControlGroup1.OptionsTableLayoutGroup.ColumnDefinitions.AddRange(New DevExpress.XtraLayout.ColumnDefinition() {ColumnDefinition1, ColumnDefinition2, ColumnDefinition3})
        RowDefinition1.Height = 25.0R
        RowDefinition1.SizeType = System.Windows.Forms.SizeType.Absolute
        RowDefinition2.Height = 540.0R
        RowDefinition2.SizeType = System.Windows.Forms.SizeType.AutoSize
        Me.LayoutControlGroup1.OptionsTableLayoutGroup.RowDefinitions.AddRange(New DevExpress.XtraLayout.RowDefinition() {RowDefinition1, RowDefinition2})
        Me.LayoutControlGroup1.Size = New System.Drawing.Size(927, 585)
        Me.LayoutControlGroup1.TextVisible = False
        '
        'LayoutControlItem1
        '
        Me.LayoutControlItem1.Control = Me.GridControl1
        Me.LayoutControlItem1.Location = New System.Drawing.Point(0, 25)
        Me.LayoutControlItem1.Name = "LayoutControlItem1"
        Me.LayoutControlItem1.OptionsTableLayoutItem.ColumnSpan = 3
        Me.LayoutControlItem1.OptionsTableLayoutItem.RowIndex = 1
        Me.LayoutControlItem1.Size = New System.Drawing.Size(907, 540)
        Me.LayoutControlItem1.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem1.TextVisible = False
        '
        'LayoutControlItem2
        '
        Me.LayoutControlItem2.Control = Me.DateEdit1
        Me.LayoutControlItem2.Location = New System.Drawing.Point(707, 0)
        Me.LayoutControlItem2.Name = "LayoutControlItem2"
        Me.LayoutControlItem2.OptionsTableLayoutItem.ColumnIndex = 2
        Me.LayoutControlItem2.Size = New System.Drawing.Size(200, 25)
        Me.LayoutControlItem2.Text = "מתאריך"
        Me.LayoutControlItem2.TextSize = New System.Drawing.Size(52, 13)
        '
        'LayoutControlItem3
        '
        Me.LayoutControlItem3.Control = Me.DateEdit2
        Me.LayoutControlItem3.Location = New System.Drawing.Point(507, 0)
        Me.LayoutControlItem3.Name = "LayoutControlItem3"
        Me.LayoutControlItem3.OptionsTableLayoutItem.ColumnIndex = 1
        Me.LayoutControlItem3.Size = New System.Drawing.Size(200, 25)
        Me.LayoutControlItem3.Text = "עד תאריך"
        Me.LayoutControlItem3.TextSize = New System.Drawing.Size(52, 13)
        '
        'LayoutControlItem4
        '
        Me.LayoutControlItem4.Control = Me.btnRefresh
        Me.LayoutControlItem4.Location = New System.Drawing.Point(0, 0)
        Me.LayoutControlItem4.Name = "LayoutControlItem4"
        Me.LayoutControlItem4.Size = New System.Drawing.Size(507, 25)
        Me.LayoutControlItem4.TextSize = New System.Drawing.Size(0, 0)
        Me.LayoutControlItem4.TextVisible = False
        '
        'colTikName
        '
        Me.colTikName.Caption = "שם התיק"
        Me.colTikName.FieldName = "TikName"
        Me.colTikName.MinWidth = 40
        Me.colTikName.Name = "colTikName"
        Me.colTikName.Visible = True
        Me.colTikName.VisibleIndex = 6
        Me.colTikName.Width = 159
        '
        'XtraForm3
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(927, 585)
        Me.Controls.Add(Me.LayoutControl1)
        Me.DataBindings.Add(New System.Windows.Forms.Binding("Location", My.MySettings.Default, "SittingLocation", True, System.Windows.Forms.DataSourceUpdateMode.OnPropertyChanged))
        Me.Location = My.MySettings.Default.SittingLocation
        Me.Name = "XtraForm3"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.Text = "לוח דיונים"
        CType(Me.LayoutControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.LayoutControl1.ResumeLayout(False)
        CType(Me.DateEdit2.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DateEdit2.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DateEdit1.Properties.CalendarTimeProperties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DateEdit1.Properties, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlGroup1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.LayoutControlItem4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LayoutControl1 As DevExpress.XtraLayout.LayoutControl
    Friend WithEvents LayoutControlGroup1 As DevExpress.XtraLayout.LayoutControlGroup
    Friend WithEvents GridControl1 As DevExpress.XtraGrid.GridControl
    Friend WithEvents GridView1 As DevExpress.XtraGrid.Views.Grid.GridView
    Friend WithEvents LayoutControlItem1 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents DateEdit2 As DevExpress.XtraEditors.DateEdit
    Friend WithEvents DateEdit1 As DevExpress.XtraEditors.DateEdit
    Friend WithEvents LayoutControlItem2 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem3 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents LayoutControlItem4 As DevExpress.XtraLayout.LayoutControlItem
    Friend WithEvents colSittingDate As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colSittingTime As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colCaseDisplayIdentifier As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colJudgeName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colCourtID As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colCourtName As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colSittingTypeID As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colRemarkSittingType As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colSittingActivityStatusID As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colSittingRejectionReasonID As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colPrimeID As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colRequestID As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colRequestDate As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colImportID As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colSittingID As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colCounter As DevExpress.XtraGrid.Columns.GridColumn
    Friend WithEvents colTikName As DevExpress.XtraGrid.Columns.GridColumn
End Class
End Namespace
