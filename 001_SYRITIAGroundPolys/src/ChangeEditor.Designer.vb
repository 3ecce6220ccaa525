<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChangeEditor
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
    Me.tbChange = New System.Windows.Forms.TextBox()
    Me.lblChange = New System.Windows.Forms.Label()
    Me.btnGo = New System.Windows.Forms.Button()
    Me.SuspendLayout()
    '
    'tbChange
    '
    Me.tbChange.Location = New System.Drawing.Point(91, 38)
    Me.tbChange.Name = "tbChange"
    Me.tbChange.Size = New System.Drawing.Size(63, 20)
    Me.tbChange.TabIndex = 0
    '
    'lblChange
    '
    Me.lblChange.AutoSize = True
    Me.lblChange.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
    Me.lblChange.Location = New System.Drawing.Point(26, 9)
    Me.lblChange.Name = "lblChange"
    Me.lblChange.Size = New System.Drawing.Size(142, 13)
    Me.lblChange.TabIndex = 1
    Me.lblChange.Text = "Please enter amount of "
    '
    'btnGo
    '
    Me.btnGo.Location = New System.Drawing.Point(91, 70)
    Me.btnGo.Name = "btnGo"
    Me.btnGo.Size = New System.Drawing.Size(75, 23)
    Me.btnGo.TabIndex = 2
    Me.btnGo.Text = "Continue"
    Me.btnGo.UseVisualStyleBackColor = True
    '
    'ChangeEditor
    '
    Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
    Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
    Me.ClientSize = New System.Drawing.Size(256, 105)
    Me.Controls.Add(Me.btnGo)
    Me.Controls.Add(Me.lblChange)
    Me.Controls.Add(Me.tbChange)
    Me.Name = "ChangeEditor"
    Me.Text = "ChangeEditor"
    Me.ResumeLayout(False)
    Me.PerformLayout()

  End Sub
  Friend WithEvents tbChange As System.Windows.Forms.TextBox
  Friend WithEvents lblChange As System.Windows.Forms.Label
  Friend WithEvents btnGo As System.Windows.Forms.Button
End Class
