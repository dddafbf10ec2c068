Namespace CalleRa
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmTools
    Inherits DevExpress.XtraEditors.XtraForm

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
        Me.FluentDesignFormContainer1 = New DevExpress.XtraBars.FluentDesignSystem.FluentDesignFormContainer()
        Me.AccordionControl1 = New DevExpress.XtraBars.Navigation.AccordionControl()
        Me.FluentDesignFormControl1 = New DevExpress.XtraBars.FluentDesignSystem.FluentDesignFormControl()
        Me.btnCreateDocxFromDotx = New System.Windows.Forms.Button()
        Me.btnExportToPdf = New System.Windows.Forms.Button()
        Me.btnFindAllMarks = New System.Windows.Forms.Button()
        Me.btnMergeFieldsContent = New System.Windows.Forms.Button()
        Me.btnOpenMicrosoftWord = New System.Windows.Forms.Button()
        Me.btnOpenWordDocFromTemplate = New System.Windows.Forms.Button()
        Me.btnSearchAndReplace = New System.Windows.Forms.Button()
        Me.btnConvertDocToDocx = New System.Windows.Forms.Button()
        Me.btnFullCircle = New System.Windows.Forms.Button()
        Me.btnFindAllBookmarks = New System.Windows.Forms.Button()
        Me.btnSign = New System.Windows.Forms.Button()
        CType(Me.AccordionControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.FluentDesignFormControl1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'FluentDesignFormContainer1
        '
        Me.FluentDesignFormContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.FluentDesignFormContainer1.Location = New System.Drawing.Point(260, 0)
        Me.FluentDesignFormContainer1.Name = "FluentDesignFormContainer1"
        Me.FluentDesignFormContainer1.Size = New System.Drawing.Size(540, 450)
        Me.FluentDesignFormContainer1.TabIndex = 0
        '
        'AccordionControl1
        '
        Me.AccordionControl1.Dock = System.Windows.Forms.DockStyle.Left
        Me.AccordionControl1.Location = New System.Drawing.Point(0, 0)
        Me.AccordionControl1.Name = "AccordionControl1"
        Me.AccordionControl1.ScrollBarMode = DevExpress.XtraBars.Navigation.ScrollBarMode.Touch
        Me.AccordionControl1.Size = New System.Drawing.Size(260, 450)
        Me.AccordionControl1.TabIndex = 1
        Me.AccordionControl1.ViewType = DevExpress.XtraBars.Navigation.AccordionControlViewType.HamburgerMenu
        '
        'FluentDesignFormControl1
        '
        Me.FluentDesignFormControl1.Location = New System.Drawing.Point(0, 0)
        Me.FluentDesignFormControl1.Name = "FluentDesignFormControl1"
        Me.FluentDesignFormControl1.Size = New System.Drawing.Size(800, 0)
        Me.FluentDesignFormControl1.TabIndex = 2
        Me.FluentDesignFormControl1.TabStop = False
        '
        'btnCreateDocxFromDotx
        '
        Me.btnCreateDocxFromDotx.Location = New System.Drawing.Point(498, 47)
        Me.btnCreateDocxFromDotx.Name = "btnCreateDocxFromDotx"
        Me.btnCreateDocxFromDotx.Size = New System.Drawing.Size(275, 37)
        Me.btnCreateDocxFromDotx.TabIndex = 0
        Me.btnCreateDocxFromDotx.Text = "CreateDocxFromDotx"
        Me.btnCreateDocxFromDotx.UseVisualStyleBackColor = True
        '
        'btnExportToPdf
        '
        Me.btnExportToPdf.Location = New System.Drawing.Point(498, 103)
        Me.btnExportToPdf.Name = "btnExportToPdf"
        Me.btnExportToPdf.Size = New System.Drawing.Size(275, 37)
        Me.btnExportToPdf.TabIndex = 1
        Me.btnExportToPdf.Text = "ExportToPdf"
        Me.btnExportToPdf.UseVisualStyleBackColor = True
        '
        'btnFindAllMarks
        '
        Me.btnFindAllMarks.Location = New System.Drawing.Point(498, 166)
        Me.btnFindAllMarks.Name = "btnFindAllMarks"
        Me.btnFindAllMarks.Size = New System.Drawing.Size(275, 37)
        Me.btnFindAllMarks.TabIndex = 2
        Me.btnFindAllMarks.Text = "FindAllMarks"
        Me.btnFindAllMarks.UseVisualStyleBackColor = True
        '
        'btnMergeFieldsContent
        '
        Me.btnMergeFieldsContent.Location = New System.Drawing.Point(498, 231)
        Me.btnMergeFieldsContent.Name = "btnMergeFieldsContent"
        Me.btnMergeFieldsContent.Size = New System.Drawing.Size(275, 37)
        Me.btnMergeFieldsContent.TabIndex = 3
        Me.btnMergeFieldsContent.Text = "MergeFieldsContent"
        Me.btnMergeFieldsContent.UseVisualStyleBackColor = True
        '
        'btnOpenMicrosoftWord
        '
        Me.btnOpenMicrosoftWord.Location = New System.Drawing.Point(498, 299)
        Me.btnOpenMicrosoftWord.Name = "btnOpenMicrosoftWord"
        Me.btnOpenMicrosoftWord.Size = New System.Drawing.Size(275, 37)
        Me.btnOpenMicrosoftWord.TabIndex = 4
        Me.btnOpenMicrosoftWord.Text = "OpenMicrosoftWord"
        Me.btnOpenMicrosoftWord.UseVisualStyleBackColor = True
        '
        'btnOpenWordDocFromTemplate
        '
        Me.btnOpenWordDocFromTemplate.Location = New System.Drawing.Point(498, 370)
        Me.btnOpenWordDocFromTemplate.Name = "btnOpenWordDocFromTemplate"
        Me.btnOpenWordDocFromTemplate.Size = New System.Drawing.Size(275, 37)
        Me.btnOpenWordDocFromTemplate.TabIndex = 5
        Me.btnOpenWordDocFromTemplate.Text = "OpenWordDocFromTemplate"
        Me.btnOpenWordDocFromTemplate.UseVisualStyleBackColor = True
        '
        'btnSearchAndReplace
        '
        Me.btnSearchAndReplace.Location = New System.Drawing.Point(94, 47)
        Me.btnSearchAndReplace.Name = "btnSearchAndReplace"
        Me.btnSearchAndReplace.Size = New System.Drawing.Size(275, 37)
        Me.btnSearchAndReplace.TabIndex = 6
        Me.btnSearchAndReplace.Text = "SearchAndReplace"
        Me.btnSearchAndReplace.UseVisualStyleBackColor = True
        '
        'btnConvertDocToDocx
        '
        Me.btnConvertDocToDocx.Location = New System.Drawing.Point(94, 103)
        Me.btnConvertDocToDocx.Name = "btnConvertDocToDocx"
        Me.btnConvertDocToDocx.Size = New System.Drawing.Size(275, 37)
        Me.btnConvertDocToDocx.TabIndex = 7
        Me.btnConvertDocToDocx.Text = "ConvertDocToDocx"
        Me.btnConvertDocToDocx.UseVisualStyleBackColor = True
        '
        'btnFullCircle
        '
        Me.btnFullCircle.Location = New System.Drawing.Point(94, 166)
        Me.btnFullCircle.Name = "btnFullCircle"
        Me.btnFullCircle.Size = New System.Drawing.Size(275, 37)
        Me.btnFullCircle.TabIndex = 8
        Me.btnFullCircle.Text = "Full Circle"
        Me.btnFullCircle.UseVisualStyleBackColor = True
        '
        'btnFindAllBookmarks
        '
        Me.btnFindAllBookmarks.Location = New System.Drawing.Point(94, 231)
        Me.btnFindAllBookmarks.Name = "btnFindAllBookmarks"
        Me.btnFindAllBookmarks.Size = New System.Drawing.Size(275, 37)
        Me.btnFindAllBookmarks.TabIndex = 9
        Me.btnFindAllBookmarks.Text = "Find Al BookMarks"
        Me.btnFindAllBookmarks.UseVisualStyleBackColor = True
        '
        'btnSign
        '
        Me.btnSign.Location = New System.Drawing.Point(94, 299)
        Me.btnSign.Name = "btnSign"
        Me.btnSign.Size = New System.Drawing.Size(275, 37)
        Me.btnSign.TabIndex = 10
        Me.btnSign.Text = "Sign Document"
        Me.btnSign.UseVisualStyleBackColor = True
        '
        'frmTools
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(800, 450)
        Me.Controls.Add(Me.btnSign)
        Me.Controls.Add(Me.btnFindAllBookmarks)
        Me.Controls.Add(Me.btnFullCircle)
        Me.Controls.Add(Me.btnConvertDocToDocx)
        Me.Controls.Add(Me.btnSearchAndReplace)
        Me.Controls.Add(Me.btnOpenWordDocFromTemplate)
        Me.Controls.Add(Me.btnOpenMicrosoftWord)
        Me.Controls.Add(Me.btnMergeFieldsContent)
        Me.Controls.Add(Me.btnFindAllMarks)
        Me.Controls.Add(Me.btnExportToPdf)
        Me.Controls.Add(Me.btnCreateDocxFromDotx)
        Me.Name = "frmTools"
        Me.Text = "frmTools"
        CType(Me.AccordionControl1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.FluentDesignFormControl1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FluentDesignFormContainer1 As DevExpress.XtraBars.FluentDesignSystem.FluentDesignFormContainer
    Friend WithEvents AccordionControl1 As DevExpress.XtraBars.Navigation.AccordionControl
    Friend WithEvents FluentDesignFormControl1 As DevExpress.XtraBars.FluentDesignSystem.FluentDesignFormControl
    Friend WithEvents btnCreateDocxFromDotx As Button
    Friend WithEvents btnExportToPdf As Button
    Friend WithEvents btnFindAllMarks As Button
    Friend WithEvents btnMergeFieldsContent As Button
    Friend WithEvents btnOpenMicrosoftWord As Button
    Friend WithEvents btnOpenWordDocFromTemplate As Button
    Friend WithEvents btnSearchAndReplace As Button
    Friend WithEvents btnConvertDocToDocx As Button
    Friend WithEvents btnFullCircle As Button
    Friend WithEvents btnFindAllBookmarks As Button
    Friend WithEvents btnSign As Button
End Class
End Namespace
