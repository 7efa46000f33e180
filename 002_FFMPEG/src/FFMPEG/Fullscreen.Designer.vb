Namespace FFMPEG
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Fullscreen
    Inherits DevComponents.DotNetBar.Office2007Form

    'Form remplace la méthode Dispose pour nettoyer la liste des composants.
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

    'Requise par le Concepteur Windows Form
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.QTplayerClone1 = New AxQTOControlLib.AxQTControl()
        Me.QTplayerClone2 = New AxQTOControlLib.AxQTControl()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        CType(Me.QTplayerClone1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.QTplayerClone2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'QTplayerClone1
        '
        Me.QTplayerClone1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.QTplayerClone1.Name = "QTplayerClone1"
        Me.QTplayerClone1.TabIndex = 0
        '
        'QTplayerClone2
        '
        Me.QTplayerClone2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.QTplayerClone2.Name = "QTplayerClone2"
        Me.QTplayerClone2.TabIndex = 1
        Me.QTplayerClone2.Visible = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 40
        '
        'Fullscreen
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Black
        Me.ClientSize = New System.Drawing.Size(640, 360)
        Me.Controls.Add(Me.QTplayerClone2)
        Me.Controls.Add(Me.QTplayerClone1)
        Me.EnableGlass = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.KeyPreview = True
        Me.Name = "Fullscreen"
        Me.Text = "Plein écran"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        CType(Me.QTplayerClone1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.QTplayerClone2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents QTplayerClone1 As AxQTOControlLib.AxQTControl
    Friend WithEvents QTplayerClone2 As AxQTOControlLib.AxQTControl
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
End Namespace
