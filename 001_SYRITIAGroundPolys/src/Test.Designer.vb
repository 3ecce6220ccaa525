<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Test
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
        Me.lbTests = New System.Windows.Forms.ListBox()
        Me.btnImport = New System.Windows.Forms.Button()
        Me.btnCompile = New System.Windows.Forms.Button()
        Me.btnCreate = New System.Windows.Forms.Button()
        Me.chkAddHeader = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(138, 23)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(104, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Select Test Case"
        '
        'lbTests
        '
        Me.lbTests.FormattingEnabled = True
        Me.lbTests.Location = New System.Drawing.Point(30, 50)
        Me.lbTests.Name = "lbTests"
        Me.lbTests.Size = New System.Drawing.Size(322, 225)
        Me.lbTests.TabIndex = 1
        '
        'btnImport
        '
        Me.btnImport.Location = New System.Drawing.Point(156, 290)
        Me.btnImport.Name = "btnImport"
        Me.btnImport.Size = New System.Drawing.Size(73, 36)
        Me.btnImport.TabIndex = 6
        Me.btnImport.Text = "Import"
        Me.btnImport.UseVisualStyleBackColor = True
        '
        'btnCompile
        '
        Me.btnCompile.Location = New System.Drawing.Point(261, 290)
        Me.btnCompile.Name = "btnCompile"
        Me.btnCompile.Size = New System.Drawing.Size(73, 36)
        Me.btnCompile.TabIndex = 5
        Me.btnCompile.Text = "Compile"
        Me.btnCompile.UseVisualStyleBackColor = True
        '
        'btnCreate
        '
        Me.btnCreate.Location = New System.Drawing.Point(53, 290)
        Me.btnCreate.Name = "btnCreate"
        Me.btnCreate.Size = New System.Drawing.Size(73, 36)
        Me.btnCreate.TabIndex = 4
        Me.btnCreate.Text = "Create"
        Me.btnCreate.UseVisualStyleBackColor = True
        '
        'chkAddHeader
        '
        Me.chkAddHeader.AutoSize = True
        Me.chkAddHeader.Location = New System.Drawing.Point(130, 345)
        Me.chkAddHeader.Name = "chkAddHeader"
        Me.chkAddHeader.Size = New System.Drawing.Size(126, 17)
        Me.chkAddHeader.TabIndex = 7
        Me.chkAddHeader.Text = "Add Header on Save"
        Me.chkAddHeader.UseVisualStyleBackColor = True
        '
        'Test
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(388, 374)
        Me.Controls.Add(Me.chkAddHeader)
        Me.Controls.Add(Me.btnImport)
        Me.Controls.Add(Me.btnCompile)
        Me.Controls.Add(Me.btnCreate)
        Me.Controls.Add(Me.lbTests)
        Me.Controls.Add(Me.Label1)
        Me.Name = "Test"
        Me.Text = "Form1"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbTests As System.Windows.Forms.ListBox
    Friend WithEvents btnImport As System.Windows.Forms.Button
    Friend WithEvents btnCompile As System.Windows.Forms.Button
    Friend WithEvents btnCreate As System.Windows.Forms.Button
    Friend WithEvents chkAddHeader As System.Windows.Forms.CheckBox
End Class
