<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TpsCadcorpMapControl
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
        Me.TPS = New Trimble.TPS.Controls.TpsSisControls.TpsSisMapControl
        Me.SuspendLayout()
        '
        'TPS
        '
        Me.TPS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TPS.Level = Trimble.TPS.Controls.TpsSisControls.TpsSisMapControl.SISLevels.SISLevelNone
        Me.TPS.Location = New System.Drawing.Point(0, 0)
        Me.TPS.Name = "TPS"
        Me.TPS.OverlayControl = Nothing
        Me.TPS.Size = New System.Drawing.Size(150, 150)
        Me.TPS.TabIndex = 0
        '
        'TpsCadcorpMapControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TPS)
        Me.Name = "TpsCadcorpMapControl"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TPS As Trimble.TPS.Controls.TpsSisControls.TpsSisMapControl

End Class
