<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DumpToFile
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
      Me.Label1 = New System.Windows.Forms.Label()
      Me.tbFileName = New System.Windows.Forms.TextBox()
      Me.gbSeparator = New System.Windows.Forms.GroupBox()
      Me.rbSep_Tab = New System.Windows.Forms.RadioButton()
      Me.rbSep_Comma = New System.Windows.Forms.RadioButton()
      Me.rbSep_Padded = New System.Windows.Forms.RadioButton()
      Me.btnSave = New System.Windows.Forms.Button()
      Me.chkNotepad = New System.Windows.Forms.CheckBox()
      Me.Label2 = New System.Windows.Forms.Label()
      Me.btnPrint = New System.Windows.Forms.Button()
      Me.Label3 = New System.Windows.Forms.Label()
      Me.Label4 = New System.Windows.Forms.Label()
      Me.Label5 = New System.Windows.Forms.Label()
      Me.gbSeparator.SuspendLayout()
      Me.SuspendLayout()
      '
      'Label1
      '
      Me.Label1.AutoSize = True
      Me.Label1.Location = New System.Drawing.Point(26, 90)
      Me.Label1.Name = "Label1"
      Me.Label1.Size = New System.Drawing.Size(54, 13)
      Me.Label1.TabIndex = 0
      Me.Label1.Text = "File Name"
      '
      'tbFileName
      '
      Me.tbFileName.Location = New System.Drawing.Point(88, 85)
      Me.tbFileName.Name = "tbFileName"
      Me.tbFileName.Size = New System.Drawing.Size(243, 20)
      Me.tbFileName.TabIndex = 1
      '
      'gbSeparator
      '
      Me.gbSeparator.Controls.Add(Me.rbSep_Tab)
      Me.gbSeparator.Controls.Add(Me.rbSep_Comma)
      Me.gbSeparator.Controls.Add(Me.rbSep_Padded)
      Me.gbSeparator.Location = New System.Drawing.Point(39, 145)
      Me.gbSeparator.Name = "gbSeparator"
      Me.gbSeparator.Size = New System.Drawing.Size(141, 95)
      Me.gbSeparator.TabIndex = 2
      Me.gbSeparator.TabStop = False
      Me.gbSeparator.Text = "Column Separator"
      '
      'rbSep_Tab
      '
      Me.rbSep_Tab.AutoSize = True
      Me.rbSep_Tab.Location = New System.Drawing.Point(6, 65)
      Me.rbSep_Tab.Name = "rbSep_Tab"
      Me.rbSep_Tab.Size = New System.Drawing.Size(94, 17)
      Me.rbSep_Tab.TabIndex = 2
      Me.rbSep_Tab.TabStop = True
      Me.rbSep_Tab.Text = "Tab-separated"
      Me.rbSep_Tab.UseVisualStyleBackColor = True
      '
      'rbSep_Comma
      '
      Me.rbSep_Comma.AutoSize = True
      Me.rbSep_Comma.Location = New System.Drawing.Point(6, 42)
      Me.rbSep_Comma.Name = "rbSep_Comma"
      Me.rbSep_Comma.Size = New System.Drawing.Size(110, 17)
      Me.rbSep_Comma.TabIndex = 1
      Me.rbSep_Comma.TabStop = True
      Me.rbSep_Comma.Text = "Comma-separated"
      Me.rbSep_Comma.UseVisualStyleBackColor = True
      '
      'rbSep_Padded
      '
      Me.rbSep_Padded.AutoSize = True
      Me.rbSep_Padded.Location = New System.Drawing.Point(6, 19)
      Me.rbSep_Padded.Name = "rbSep_Padded"
      Me.rbSep_Padded.Size = New System.Drawing.Size(121, 17)
      Me.rbSep_Padded.TabIndex = 0
      Me.rbSep_Padded.TabStop = True
      Me.rbSep_Padded.Text = "Padded with spaces"
      Me.rbSep_Padded.UseVisualStyleBackColor = True
      '
      'btnSave
      '
      Me.btnSave.Location = New System.Drawing.Point(135, 257)
      Me.btnSave.Name = "btnSave"
      Me.btnSave.Size = New System.Drawing.Size(91, 29)
      Me.btnSave.TabIndex = 3
      Me.btnSave.Text = "Save File"
      Me.btnSave.UseVisualStyleBackColor = True
      '
      'chkNotepad
      '
      Me.chkNotepad.AutoSize = True
      Me.chkNotepad.Location = New System.Drawing.Point(204, 187)
      Me.chkNotepad.Name = "chkNotepad"
      Me.chkNotepad.Size = New System.Drawing.Size(118, 17)
      Me.chkNotepad.TabIndex = 4
      Me.chkNotepad.Text = "Open with Notepad"
      Me.chkNotepad.UseVisualStyleBackColor = True
      '
      'Label2
      '
      Me.Label2.AutoSize = True
      Me.Label2.Location = New System.Drawing.Point(124, 108)
      Me.Label2.Name = "Label2"
      Me.Label2.Size = New System.Drawing.Size(160, 13)
      Me.Label2.TabIndex = 5
      Me.Label2.Text = "(file will be in AIFP's Work folder)"
      '
      'btnPrint
      '
      Me.btnPrint.Location = New System.Drawing.Point(135, 12)
      Me.btnPrint.Name = "btnPrint"
      Me.btnPrint.Size = New System.Drawing.Size(83, 29)
      Me.btnPrint.TabIndex = 6
      Me.btnPrint.Text = "Print"
      Me.btnPrint.UseVisualStyleBackColor = True
      '
      'Label3
      '
      Me.Label3.AutoSize = True
      Me.Label3.Location = New System.Drawing.Point(54, 56)
      Me.Label3.Name = "Label3"
      Me.Label3.Size = New System.Drawing.Size(85, 13)
      Me.Label3.TabIndex = 7
      Me.Label3.Text = "--------------------------"
      '
      'Label4
      '
      Me.Label4.AutoSize = True
      Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
      Me.Label4.Location = New System.Drawing.Point(143, 56)
      Me.Label4.Name = "Label4"
      Me.Label4.Size = New System.Drawing.Size(75, 13)
      Me.Label4.TabIndex = 8
      Me.Label4.Text = "Save to File"
      '
      'Label5
      '
      Me.Label5.AutoSize = True
      Me.Label5.Location = New System.Drawing.Point(224, 56)
      Me.Label5.Name = "Label5"
      Me.Label5.Size = New System.Drawing.Size(70, 13)
      Me.Label5.TabIndex = 9
      Me.Label5.Text = "---------------------"
      '
      'DumpToFile
      '
      Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
      Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
      Me.ClientSize = New System.Drawing.Size(362, 301)
      Me.Controls.Add(Me.Label5)
      Me.Controls.Add(Me.Label4)
      Me.Controls.Add(Me.Label3)
      Me.Controls.Add(Me.btnPrint)
      Me.Controls.Add(Me.Label2)
      Me.Controls.Add(Me.chkNotepad)
      Me.Controls.Add(Me.btnSave)
      Me.Controls.Add(Me.gbSeparator)
      Me.Controls.Add(Me.tbFileName)
      Me.Controls.Add(Me.Label1)
      Me.Name = "DumpToFile"
      Me.Text = "Form1"
      Me.gbSeparator.ResumeLayout(False)
      Me.gbSeparator.PerformLayout()
      Me.ResumeLayout(False)
      Me.PerformLayout()

   End Sub
   Friend WithEvents Label1 As System.Windows.Forms.Label
   Friend WithEvents tbFileName As System.Windows.Forms.TextBox
   Friend WithEvents gbSeparator As System.Windows.Forms.GroupBox
   Friend WithEvents rbSep_Tab As System.Windows.Forms.RadioButton
   Friend WithEvents rbSep_Comma As System.Windows.Forms.RadioButton
   Friend WithEvents rbSep_Padded As System.Windows.Forms.RadioButton
   Friend WithEvents btnSave As System.Windows.Forms.Button
   Friend WithEvents chkNotepad As System.Windows.Forms.CheckBox
   Friend WithEvents Label2 As System.Windows.Forms.Label
   Friend WithEvents btnPrint As System.Windows.Forms.Button
   Friend WithEvents Label3 As System.Windows.Forms.Label
   Friend WithEvents Label4 As System.Windows.Forms.Label
   Friend WithEvents Label5 As System.Windows.Forms.Label
   Friend WithEvents Printer As New System.Drawing.Printing.PrintDocument
   Friend WithEvents PrinterSettings As New System.Drawing.Printing.PrinterSettings

End Class
