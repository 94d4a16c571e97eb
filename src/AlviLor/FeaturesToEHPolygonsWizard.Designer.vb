Namespace AlviLor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FeaturesToEHPolygonsWizard
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FeaturesToEHPolygonsWizard))
        Me.MainWizard = New ETwizard.Wizard
        Me.FirstPage = New ETwizard.WizardPage
        Me.OrientationGroup = New System.Windows.Forms.GroupBox
        Me.OrientationOption2 = New System.Windows.Forms.RadioButton
        Me.OrientationOption1 = New System.Windows.Forms.RadioButton
        Me.OrientationOption0 = New System.Windows.Forms.RadioButton
        Me.cmdResultShape = New System.Windows.Forms.Button
        Me.txtResult = New System.Windows.Forms.TextBox
        Me.cmbLay = New System.Windows.Forms.ComboBox
        Me.labS1 = New System.Windows.Forms.Label
        Me.labS0 = New System.Windows.Forms.Label
        Me.MainWizard.SuspendLayout()
        Me.FirstPage.SuspendLayout()
        Me.OrientationGroup.SuspendLayout()
        Me.SuspendLayout()
        '
        'MainWizard
        '
        Me.MainWizard.Controls.Add(Me.FirstPage)
        Me.MainWizard.HelpTitle = "Convert Features to EH Polygons"
        Me.MainWizard.Location = New System.Drawing.Point(12, 12)
        Me.MainWizard.MaximumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.MinimumSize = New System.Drawing.Size(460, 290)
        Me.MainWizard.Name = "Wizard1"
        Me.MainWizard.Pages.Add(Me.FirstPage)
        Me.MainWizard.Size = New System.Drawing.Size(460, 290)
        Me.MainWizard.StartItemIndex = 0
        Me.MainWizard.TabIndex = 0
        '
        'FirstPage
        '
        Me.FirstPage.BackEnabled = True
        Me.FirstPage.Controls.Add(Me.OrientationGroup)
        Me.FirstPage.Controls.Add(Me.cmdResultShape)
        Me.FirstPage.Controls.Add(Me.txtResult)
        Me.FirstPage.Controls.Add(Me.cmbLay)
        Me.FirstPage.Controls.Add(Me.labS1)
        Me.FirstPage.Controls.Add(Me.labS0)
        Me.FirstPage.FinishEnabled = True
        Me.FirstPage.HelpText = GeoTools.EmbeddedResources.GetString(20722)
        Me.FirstPage.Location = New System.Drawing.Point(0, 50)
        Me.FirstPage.Name = "WizardPage1"
        Me.FirstPage.NextEnabled = False
        Me.FirstPage.Size = New System.Drawing.Size(285, 200)
        Me.FirstPage.TabIndex = 21
        Me.FirstPage.TabStop = False
        '
        'OrientationGroup
        '
        Me.OrientationGroup.Controls.Add(Me.OrientationOption2)
        Me.OrientationGroup.Controls.Add(Me.OrientationOption1)
        Me.OrientationGroup.Controls.Add(Me.OrientationOption0)
        Me.OrientationGroup.Location = New System.Drawing.Point(6, 114)
        Me.OrientationGroup.Name = "GroupBox1"
        Me.OrientationGroup.Size = New System.Drawing.Size(273, 81)
        Me.OrientationGroup.TabIndex = 20
        Me.OrientationGroup.TabStop = False
        Me.OrientationGroup.Text = "Please select the dissolve option "
        '
        'OrientationOption2
        '
        Me.OrientationOption2.AutoSize = True
        Me.OrientationOption2.Location = New System.Drawing.Point(6, 61)
        Me.OrientationOption2.Name = "RadioButtonET3"
        Me.OrientationOption2.Size = New System.Drawing.Size(187, 17)
        Me.OrientationOption2.TabIndex = 2
        Me.OrientationOption2.Text = "Eliminate overlapping polygons"
        Me.OrientationOption2.UseVisualStyleBackColor = True
        '
        'OrientationOption1
        '
        Me.OrientationOption1.AutoSize = True
        Me.OrientationOption1.Location = New System.Drawing.Point(6, 38)
        Me.OrientationOption1.Name = "RadioButtonET2"
        Me.OrientationOption1.Size = New System.Drawing.Size(243, 17)
        Me.OrientationOption1.TabIndex = 1
        Me.OrientationOption1.Text = "Dissolve and maintain disjunct parts of polygon"
        Me.OrientationOption1.UseVisualStyleBackColor = True
        '
        'OrientationOption0
        '
        Me.OrientationOption0.AutoSize = True
        Me.OrientationOption0.Checked = True
        Me.OrientationOption0.Location = New System.Drawing.Point(6, 15)
        Me.OrientationOption0.Name = "RadioButtonET1"
        Me.OrientationOption0.Size = New System.Drawing.Size(265, 17)
        Me.OrientationOption0.TabIndex = 0
        Me.OrientationOption0.TabStop = True
        Me.OrientationOption0.Text = "Dissolve, keep only the largest disjunct part of polygon"
        Me.OrientationOption0.UseVisualStyleBackColor = True
        '
        'cmdResultShape
        '
        Me.cmdResultShape.BackColor = System.Drawing.SystemColors.Control
        Me.cmdResultShape.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdResultShape.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdResultShape.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdResultShape.Image = CType(resources.GetObject("cmdResultShape.Image"), System.Drawing.Image)
        Me.cmdResultShape.Location = New System.Drawing.Point(244, 88)
        Me.cmdResultShape.Name = "cmdResultShape"
        Me.cmdResultShape.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdResultShape.Size = New System.Drawing.Size(25, 21)
        Me.cmdResultShape.TabIndex = 19
        Me.cmdResultShape.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.cmdResultShape.UseVisualStyleBackColor = False
        Me.cmdResultShape.Visible = False
        '
        'txtResult
        '
        Me.txtResult.AcceptsReturn = True
        Me.txtResult.BackColor = System.Drawing.SystemColors.Window
        Me.txtResult.Cursor = System.Windows.Forms.Cursors.IBeam
        Me.txtResult.Enabled = False
        Me.txtResult.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtResult.ForeColor = System.Drawing.SystemColors.WindowText
        Me.txtResult.Location = New System.Drawing.Point(18, 88)
        Me.txtResult.MaxLength = 0
        Me.txtResult.Name = "txtResult"
        Me.txtResult.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.txtResult.Size = New System.Drawing.Size(220, 20)
        Me.txtResult.TabIndex = 18
        Me.txtResult.Visible = False
        '
        'cmbLay
        '
        Me.cmbLay.BackColor = System.Drawing.SystemColors.Window
        Me.cmbLay.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbLay.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbLay.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbLay.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbLay.Location = New System.Drawing.Point(18, 36)
        Me.cmbLay.Name = "cmbLay"
        Me.cmbLay.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbLay.Size = New System.Drawing.Size(251, 22)
        Me.cmbLay.TabIndex = 17
        '
        'labS1
        '
        Me.labS1.BackColor = System.Drawing.SystemColors.Control
        Me.labS1.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS1.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS1.Location = New System.Drawing.Point(15, 68)
        Me.labS1.Name = "labS1"
        Me.labS1.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS1.Size = New System.Drawing.Size(254, 17)
        Me.labS1.TabIndex = 16
        Me.labS1.Text = "Feature class in output workspace for saving results:"
        Me.labS1.Visible = False
        '
        'labS0
        '
        Me.labS0.BackColor = System.Drawing.SystemColors.Control
        Me.labS0.Cursor = System.Windows.Forms.Cursors.Default
        Me.labS0.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.labS0.ForeColor = System.Drawing.SystemColors.ControlText
        Me.labS0.Location = New System.Drawing.Point(15, 16)
        Me.labS0.Name = "labS0"
        Me.labS0.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.labS0.Size = New System.Drawing.Size(220, 17)
        Me.labS0.TabIndex = 15
        Me.labS0.Text = "Feature class for conversion:"
        '
        'FeaturesToEHPolygonsWizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 308)
        Me.Controls.Add(Me.MainWizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.KeyPreview = True
        Me.Name = "FeaturesToEHPolygonsWizard"
        Me.Text = "Convert Features to EH Polygons"
        Me.MainWizard.ResumeLayout(False)
        Me.FirstPage.ResumeLayout(False)
        Me.FirstPage.PerformLayout()
        Me.OrientationGroup.ResumeLayout(False)
        Me.OrientationGroup.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents MainWizard As ETwizard.Wizard
    Friend WithEvents FirstPage As ETwizard.WizardPage
    Public WithEvents cmdResultShape As System.Windows.Forms.Button
    Public WithEvents txtResult As System.Windows.Forms.TextBox
    Public WithEvents cmbLay As System.Windows.Forms.ComboBox
    Public WithEvents labS1 As System.Windows.Forms.Label
    Public WithEvents labS0 As System.Windows.Forms.Label
    Friend WithEvents OrientationGroup As System.Windows.Forms.GroupBox
    Friend WithEvents OrientationOption2 As System.Windows.Forms.RadioButton
    Friend WithEvents OrientationOption1 As System.Windows.Forms.RadioButton
    Friend WithEvents OrientationOption0 As System.Windows.Forms.RadioButton
End Class
End Namespace
