Namespace AlviLor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutForm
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
        Me.lblstatus = New System.Windows.Forms.Label
        Me.lblerror = New System.Windows.Forms.Label
        Me.lblcont = New System.Windows.Forms.Label
        Me.lblcover = New System.Windows.Forms.Label
        Me.cblic = New System.Windows.Forms.Label
        Me.btnOK = New System.Windows.Forms.Button
        Me.SuspendLayout()
        '
        'lblstatus
        '
        Me.lblstatus.Location = New System.Drawing.Point(12, 12)
        Me.lblstatus.Name = "lblstatus"
        Me.lblstatus.Size = New System.Drawing.Size(360, 20)
        Me.lblstatus.TabIndex = 0
        '
        'lblerror
        '
        Me.lblerror.Location = New System.Drawing.Point(12, 36)
        Me.lblerror.Name = "lblerror"
        Me.lblerror.Size = New System.Drawing.Size(360, 20)
        Me.lblerror.TabIndex = 1
        '
        'lblcont
        '
        Me.lblcont.Location = New System.Drawing.Point(12, 60)
        Me.lblcont.Name = "lblcont"
        Me.lblcont.Size = New System.Drawing.Size(360, 20)
        Me.lblcont.TabIndex = 2
        Me.lblcont.Text = "Licence details:"
        '
        'lblcover
        '
        Me.lblcover.Location = New System.Drawing.Point(12, 84)
        Me.lblcover.Name = "lblcover"
        Me.lblcover.Size = New System.Drawing.Size(360, 20)
        Me.lblcover.TabIndex = 3
        '
        'cblic
        '
        Me.cblic.Location = New System.Drawing.Point(12, 108)
        Me.cblic.Name = "cblic"
        Me.cblic.Size = New System.Drawing.Size(360, 40)
        Me.cblic.TabIndex = 4
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(297, 156)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 25)
        Me.btnOK.TabIndex = 5
        Me.btnOK.Text = "OK"
        '
        'AboutForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnOK
        Me.ClientSize = New System.Drawing.Size(384, 193)
        Me.Controls.Add(Me.lblstatus)
        Me.Controls.Add(Me.lblerror)
        Me.Controls.Add(Me.lblcont)
        Me.Controls.Add(Me.lblcover)
        Me.Controls.Add(Me.cblic)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutForm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.Manual
        Me.Text = "About"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblstatus As System.Windows.Forms.Label
    Friend WithEvents lblerror As System.Windows.Forms.Label
    Friend WithEvents lblcont As System.Windows.Forms.Label
    Friend WithEvents lblcover As System.Windows.Forms.Label
    Friend WithEvents cblic As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
End Class
End Namespace
