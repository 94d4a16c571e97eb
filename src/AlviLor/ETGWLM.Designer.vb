Namespace AlviLor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ETGWLM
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
        Me.lblStatus = New System.Windows.Forms.Label
        Me.txtKey = New System.Windows.Forms.TextBox
        Me.lblResult = New System.Windows.Forms.Label
        Me.btnApply = New System.Windows.Forms.Button
        Me.btnClose = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblStatus
        '
        Me.lblStatus.Location = New System.Drawing.Point(12, 12)
        Me.lblStatus.Name = "lblStatus"
        Me.lblStatus.Size = New System.Drawing.Size(300, 20)
        Me.lblStatus.TabIndex = 0
        Me.lblStatus.Text = "No licence is installed. Licence key:"
        '
        'txtKey
        '
        Me.txtKey.Location = New System.Drawing.Point(12, 36)
        Me.txtKey.Name = "txtKey"
        Me.txtKey.Size = New System.Drawing.Size(300, 20)
        Me.txtKey.TabIndex = 1
        '
        'lblResult
        '
        Me.lblResult.Location = New System.Drawing.Point(12, 62)
        Me.lblResult.Name = "lblResult"
        Me.lblResult.Size = New System.Drawing.Size(300, 20)
        Me.lblResult.TabIndex = 2
        '
        'btnApply
        '
        Me.btnApply.Location = New System.Drawing.Point(156, 88)
        Me.btnApply.Name = "btnApply"
        Me.btnApply.Size = New System.Drawing.Size(75, 25)
        Me.btnApply.TabIndex = 3
        Me.btnApply.Text = "Apply"
        '
        'btnClose
        '
        Me.btnClose.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnClose.Location = New System.Drawing.Point(237, 88)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 25)
        Me.btnClose.TabIndex = 4
        Me.btnClose.Text = "Close"
        '
        'ETGWLM
        '
        Me.AcceptButton = Me.btnApply
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnClose
        Me.ClientSize = New System.Drawing.Size(324, 125)
        Me.Controls.Add(Me.lblStatus)
        Me.Controls.Add(Me.txtKey)
        Me.Controls.Add(Me.lblResult)
        Me.Controls.Add(Me.btnApply)
        Me.Controls.Add(Me.btnClose)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "ETGWLM"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "Licence manager"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents txtKey As System.Windows.Forms.TextBox
    Friend WithEvents lblResult As System.Windows.Forms.Label
    Friend WithEvents btnApply As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
End Class
End Namespace
