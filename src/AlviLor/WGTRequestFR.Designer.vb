Namespace AlviLor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class WGTRequestFR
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
        Me.rbRequest = New System.Windows.Forms.RadioButton
        Me.rbEntrykey = New System.Windows.Forms.RadioButton
        Me.txtKey = New System.Windows.Forms.TextBox
        Me.lblResult = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'rbRequest
        '
        Me.rbRequest.Checked = True
        Me.rbRequest.Location = New System.Drawing.Point(12, 12)
        Me.rbRequest.Name = "rbRequest"
        Me.rbRequest.Size = New System.Drawing.Size(300, 20)
        Me.rbRequest.TabIndex = 0
        Me.rbRequest.Text = "Request a licence key"
        '
        'rbEntrykey
        '
        Me.rbEntrykey.Location = New System.Drawing.Point(12, 36)
        Me.rbEntrykey.Name = "rbEntrykey"
        Me.rbEntrykey.Size = New System.Drawing.Size(300, 20)
        Me.rbEntrykey.TabIndex = 1
        Me.rbEntrykey.Text = "Enter a licence key"
        '
        'txtKey
        '
        Me.txtKey.Location = New System.Drawing.Point(30, 60)
        Me.txtKey.Name = "txtKey"
        Me.txtKey.Size = New System.Drawing.Size(282, 20)
        Me.txtKey.TabIndex = 2
        '
        'lblResult
        '
        Me.lblResult.Location = New System.Drawing.Point(12, 86)
        Me.lblResult.Name = "lblResult"
        Me.lblResult.Size = New System.Drawing.Size(300, 20)
        Me.lblResult.TabIndex = 3
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(156, 112)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 25)
        Me.btnOK.TabIndex = 4
        Me.btnOK.Text = "OK"
        '
        'btnCancel
        '
        Me.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancel.Location = New System.Drawing.Point(237, 112)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(75, 25)
        Me.btnCancel.TabIndex = 5
        Me.btnCancel.Text = "Close"
        '
        'WGTRequestFR
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancel
        Me.ClientSize = New System.Drawing.Size(324, 149)
        Me.Controls.Add(Me.rbRequest)
        Me.Controls.Add(Me.rbEntrykey)
        Me.Controls.Add(Me.txtKey)
        Me.Controls.Add(Me.lblResult)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "WGTRequestFR"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Licence request"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents rbRequest As System.Windows.Forms.RadioButton
    Friend WithEvents rbEntrykey As System.Windows.Forms.RadioButton
    Friend WithEvents txtKey As System.Windows.Forms.TextBox
    Friend WithEvents lblResult As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
End Namespace
