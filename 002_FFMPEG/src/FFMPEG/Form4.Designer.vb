Namespace FFMPEG
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Form4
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
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.h = New System.Windows.Forms.TextBox()
        Me.min = New System.Windows.Forms.TextBox()
        Me.sec = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.t = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.vdebit = New System.Windows.Forms.Label()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(6, 6)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(230, 20)
        Me.TextBox1.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(6, 35)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(110, 13)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Durée (h min s) :"
        '
        'h
        '
        Me.h.Location = New System.Drawing.Point(120, 32)
        Me.h.Name = "h"
        Me.h.Size = New System.Drawing.Size(36, 20)
        Me.h.TabIndex = 2
        Me.h.Text = "0"
        '
        'min
        '
        Me.min.Location = New System.Drawing.Point(160, 32)
        Me.min.Name = "min"
        Me.min.Size = New System.Drawing.Size(36, 20)
        Me.min.TabIndex = 3
        Me.min.Text = "0"
        '
        'sec
        '
        Me.sec.Location = New System.Drawing.Point(200, 32)
        Me.sec.Name = "sec"
        Me.sec.Size = New System.Drawing.Size(36, 20)
        Me.sec.TabIndex = 4
        Me.sec.Text = "0"
        '
        'Label2
        '
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(6, 61)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(110, 13)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Taille voulue (Mo) :"
        '
        't
        '
        Me.t.Location = New System.Drawing.Point(120, 58)
        Me.t.Name = "t"
        Me.t.Size = New System.Drawing.Size(116, 20)
        Me.t.TabIndex = 6
        '
        'Label3
        '
        Me.Label3.ForeColor = System.Drawing.Color.White
        Me.Label3.Location = New System.Drawing.Point(6, 87)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(110, 13)
        Me.Label3.TabIndex = 7
        Me.Label3.Text = "Débit vidéo :"
        '
        'vdebit
        '
        Me.vdebit.ForeColor = System.Drawing.Color.White
        Me.vdebit.Location = New System.Drawing.Point(120, 87)
        Me.vdebit.Name = "vdebit"
        Me.vdebit.Size = New System.Drawing.Size(116, 13)
        Me.vdebit.TabIndex = 8
        '
        'Timer1
        '
        Me.Timer1.Enabled = True
        '
        'Form4
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer), CType(CType(50, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(242, 108)
        Me.Controls.Add(Me.vdebit)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.t)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.sec)
        Me.Controls.Add(Me.min)
        Me.Controls.Add(Me.h)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.TextBox1)
        Me.EnableGlass = False
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Form4"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Calcul du débit"
        Me.TopMost = True
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents h As System.Windows.Forms.TextBox
    Friend WithEvents min As System.Windows.Forms.TextBox
    Friend WithEvents sec As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents t As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents vdebit As System.Windows.Forms.Label
    Friend WithEvents Timer1 As System.Windows.Forms.Timer
End Class
End Namespace
