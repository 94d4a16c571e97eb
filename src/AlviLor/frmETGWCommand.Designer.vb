Namespace AlviLor
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmETGWCommand
    Inherits System.Windows.Forms.Form
#Region "Windows-Formularbe-Designer generierter Code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'Dieser Aufruf ist für den Windows-Formularbe-Designer erforderlich.
        InitializeComponent()
    End Sub
    'Formular überschreibt Löschmethode von Basisklasse
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing Then
            If Not components Is Nothing Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(Disposing)
    End Sub
    'Wird vom Windows-Formularbe-Designer benötigt.
    Private components As System.ComponentModel.IContainer
    Public ToolTip1 As System.Windows.Forms.ToolTip
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.RunButton = New System.Windows.Forms.Button
        Me.EtgwPanel = New System.Windows.Forms.Panel
        Me.SuspendLayout()
        '
        'RunButton
        '
        Me.RunButton.AutoSize = True
        Me.RunButton.BackgroundImage = Global.GeoTools.ResourceImages.etgw_command3
        Me.RunButton.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.RunButton.FlatAppearance.BorderColor = System.Drawing.SystemColors.Control
        Me.RunButton.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.RunButton.Font = New System.Drawing.Font("VelriVan", 6.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.RunButton.ForeColor = System.Drawing.SystemColors.Control
        Me.RunButton.ImageAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.RunButton.Location = New System.Drawing.Point(23, 20)
        Me.RunButton.Margin = New System.Windows.Forms.Padding(0)
        Me.RunButton.MaximumSize = New System.Drawing.Size(50, 24)
        Me.RunButton.Name = "cmdETGWRun"
        Me.RunButton.Size = New System.Drawing.Size(46, 24)
        Me.RunButton.TabIndex = 0
        Me.RunButton.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.RunButton.UseVisualStyleBackColor = True
        '
        'EtgwPanel
        '
        Me.EtgwPanel.BackgroundImage = Global.GeoTools.ResourceImages.etgw_command3
        Me.EtgwPanel.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.EtgwPanel.Cursor = System.Windows.Forms.Cursors.Hand
        Me.EtgwPanel.Location = New System.Drawing.Point(107, 47)
        Me.EtgwPanel.Margin = New System.Windows.Forms.Padding(0)
        Me.EtgwPanel.Name = "panETGW"
        Me.EtgwPanel.Size = New System.Drawing.Size(46, 22)
        Me.EtgwPanel.TabIndex = 1
        '
        'frmETGWCommand
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(232, 92)
        Me.ControlBox = False
        Me.Controls.Add(Me.EtgwPanel)
        Me.Controls.Add(Me.RunButton)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("VelriVan", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Location = New System.Drawing.Point(3, 24)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmETGWCommand"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "VelriVan"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RunButton As System.Windows.Forms.Button
    Friend WithEvents EtgwPanel As System.Windows.Forms.Panel
#End Region
End Class
End Namespace
