Namespace ETwizard
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Wizard
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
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
        Me.lblTitle = New System.Windows.Forms.Label
        Me.labDescription = New System.Windows.Forms.Label
        Me.lblHelpText = New System.Windows.Forms.Label
        Me.btnHelp = New System.Windows.Forms.Button
        Me.btnBack = New System.Windows.Forms.Button
        Me.btnNext = New System.Windows.Forms.Button
        Me.btnFinish = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblTitle
        '
        Me.lblTitle.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.Location = New System.Drawing.Point(8, 6)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(444, 18)
        Me.lblTitle.TabIndex = 0
        '
        'labDescription
        '
        Me.labDescription.Location = New System.Drawing.Point(8, 26)
        Me.labDescription.Name = "labDescription"
        Me.labDescription.Size = New System.Drawing.Size(444, 20)
        Me.labDescription.TabIndex = 1
        '
        'lblHelpText
        '
        Me.lblHelpText.Location = New System.Drawing.Point(290, 55)
        Me.lblHelpText.Name = "lblHelpText"
        Me.lblHelpText.Size = New System.Drawing.Size(165, 190)
        Me.lblHelpText.TabIndex = 2
        '
        'btnHelp
        '
        Me.btnHelp.Location = New System.Drawing.Point(5, 258)
        Me.btnHelp.Name = "btnHelp"
        Me.btnHelp.Size = New System.Drawing.Size(68, 25)
        Me.btnHelp.TabIndex = 7
        Me.btnHelp.Text = "Help"
        '
        'btnBack
        '
        Me.btnBack.Location = New System.Drawing.Point(168, 258)
        Me.btnBack.Name = "btnBack"
        Me.btnBack.Size = New System.Drawing.Size(68, 25)
        Me.btnBack.TabIndex = 3
        Me.btnBack.Text = "< Back"
        '
        'btnNext
        '
        Me.btnNext.Location = New System.Drawing.Point(240, 258)
        Me.btnNext.Name = "btnNext"
        Me.btnNext.Size = New System.Drawing.Size(68, 25)
        Me.btnNext.TabIndex = 4
        Me.btnNext.Text = "Next >"
        '
        'btnFinish
        '
        Me.btnFinish.Location = New System.Drawing.Point(312, 258)
        Me.btnFinish.Name = "btnFinish"
        Me.btnFinish.Size = New System.Drawing.Size(68, 25)
        Me.btnFinish.TabIndex = 5
        Me.btnFinish.Text = "Finish"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(386, 258)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(68, 25)
        Me.btnCancel.TabIndex = 6
        Me.btnCancel.Text = "Cancel"
        '
        'Wizard
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.Controls.Add(Me.lblTitle)
        Me.Controls.Add(Me.labDescription)
        Me.Controls.Add(Me.lblHelpText)
        Me.Controls.Add(Me.btnHelp)
        Me.Controls.Add(Me.btnBack)
        Me.Controls.Add(Me.btnNext)
        Me.Controls.Add(Me.btnFinish)
        Me.Controls.Add(Me.btnCancel)
        Me.Name = "Wizard"
        Me.Size = New System.Drawing.Size(460, 290)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Public WithEvents labDescription As System.Windows.Forms.Label
    Friend WithEvents lblHelpText As System.Windows.Forms.Label
    Friend WithEvents btnHelp As System.Windows.Forms.Button
    Friend WithEvents btnBack As System.Windows.Forms.Button
    Friend WithEvents btnNext As System.Windows.Forms.Button
    Friend WithEvents btnFinish As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button

End Class
End Namespace
