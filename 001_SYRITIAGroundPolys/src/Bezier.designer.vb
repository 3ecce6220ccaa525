<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Bezier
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
        Me.pbBezier = New System.Windows.Forms.PictureBox()
        Me.btnGo = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.gbZoom = New System.Windows.Forms.GroupBox()
        Me.btnZoomIn = New System.Windows.Forms.Button()
        Me.btnZoomOut = New System.Windows.Forms.Button()
        Me.lblRate = New System.Windows.Forms.Label()
        Me.tbRate = New System.Windows.Forms.TextBox()
        CType(Me.pbBezier, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbZoom.SuspendLayout()
        Me.SuspendLayout()
        '
        'pbBezier
        '
        Me.pbBezier.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.pbBezier.Location = New System.Drawing.Point(20, 69)
        Me.pbBezier.Name = "pbBezier"
        Me.pbBezier.Size = New System.Drawing.Size(707, 545)
        Me.pbBezier.TabIndex = 0
        Me.pbBezier.TabStop = False
        '
        'btnGo
        '
        Me.btnGo.Location = New System.Drawing.Point(240, 632)
        Me.btnGo.Name = "btnGo"
        Me.btnGo.Size = New System.Drawing.Size(102, 32)
        Me.btnGo.TabIndex = 0
        Me.btnGo.TabStop = False
        Me.btnGo.Text = "Continue"
        Me.btnGo.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(413, 632)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(102, 32)
        Me.btnCancel.TabIndex = 0
        Me.btnCancel.TabStop = False
        Me.btnCancel.Text = "Cancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'gbZoom
        '
        Me.gbZoom.Controls.Add(Me.btnZoomIn)
        Me.gbZoom.Controls.Add(Me.btnZoomOut)
        Me.gbZoom.Location = New System.Drawing.Point(650, 11)
        Me.gbZoom.Name = "gbZoom"
        Me.gbZoom.Size = New System.Drawing.Size(77, 52)
        Me.gbZoom.TabIndex = 244
        Me.gbZoom.TabStop = False
        Me.gbZoom.Text = "Zoom"
        '
        'btnZoomIn
        '
        Me.btnZoomIn.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnZoomIn.Location = New System.Drawing.Point(5, 15)
        Me.btnZoomIn.Name = "btnZoomIn"
        Me.btnZoomIn.Size = New System.Drawing.Size(32, 32)
        Me.btnZoomIn.TabIndex = 218
        Me.btnZoomIn.Text = "+"
        Me.btnZoomIn.UseVisualStyleBackColor = True
        '
        'btnZoomOut
        '
        Me.btnZoomOut.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.btnZoomOut.Location = New System.Drawing.Point(41, 15)
        Me.btnZoomOut.Name = "btnZoomOut"
        Me.btnZoomOut.Size = New System.Drawing.Size(32, 32)
        Me.btnZoomOut.TabIndex = 219
        Me.btnZoomOut.Text = "-"
        Me.btnZoomOut.UseVisualStyleBackColor = True
        '
        'lblRate
        '
        Me.lblRate.AutoSize = True
        Me.lblRate.Location = New System.Drawing.Point(32, 37)
        Me.lblRate.Name = "lblRate"
        Me.lblRate.Size = New System.Drawing.Size(196, 13)
        Me.lblRate.TabIndex = 245
        Me.lblRate.Text = "Angular rate of change/vertex (degrees)"
        '
        'tbRate
        '
        Me.tbRate.Location = New System.Drawing.Point(234, 34)
        Me.tbRate.Name = "tbRate"
        Me.tbRate.Size = New System.Drawing.Size(43, 20)
        Me.tbRate.TabIndex = 246
        '
        'Bezier
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(748, 676)
        Me.Controls.Add(Me.tbRate)
        Me.Controls.Add(Me.lblRate)
        Me.Controls.Add(Me.gbZoom)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnGo)
        Me.Controls.Add(Me.pbBezier)
        Me.Name = "Bezier"
        Me.Text = "Bezier"
        CType(Me.pbBezier, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbZoom.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents pbBezier As System.Windows.Forms.PictureBox
    Friend WithEvents btnGo As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents gbZoom As System.Windows.Forms.GroupBox
    Friend WithEvents btnZoomIn As System.Windows.Forms.Button
    Friend WithEvents btnZoomOut As System.Windows.Forms.Button
    Friend WithEvents lblRate As System.Windows.Forms.Label
    Friend WithEvents tbRate As System.Windows.Forms.TextBox
    Private WithEvents sb_H As New HScrollBar
    Private WithEvents sb_V As New VScrollBar
End Class
