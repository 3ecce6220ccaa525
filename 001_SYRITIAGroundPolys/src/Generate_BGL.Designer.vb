<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Generate_BGL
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
        Me.btnGo = New System.Windows.Forms.Button
        Me.rbElev_ARP = New System.Windows.Forms.RadioButton
        Me.rbSpecial = New System.Windows.Forms.RadioButton
        Me.tbVisibility_Lines = New System.Windows.Forms.TextBox
        Me.tbVisibility_Polys = New System.Windows.Forms.TextBox
        Me.lblLineVisibility = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblGroupSize = New System.Windows.Forms.Label
        Me.tbGroupSize = New System.Windows.Forms.TextBox
        Me.gbSpecial = New System.Windows.Forms.GroupBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.lblSpecial = New System.Windows.Forms.Label
        Me.rbElev_Local = New System.Windows.Forms.RadioButton
        Me.chkDX10 = New System.Windows.Forms.CheckBox
        Me.tbOffset = New System.Windows.Forms.TextBox
        Me.lblOffset = New System.Windows.Forms.Label
        Me.lblOffset_mm = New System.Windows.Forms.Label
        Me.chkIllum = New System.Windows.Forms.CheckBox
        Me.chkFS8 = New System.Windows.Forms.CheckBox
        Me.gbSpecial.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnGo
        '
        Me.btnGo.Location = New System.Drawing.Point(82, 320)
        Me.btnGo.Name = "btnGo"
        Me.btnGo.Size = New System.Drawing.Size(75, 29)
        Me.btnGo.TabIndex = 0
        Me.btnGo.Text = "Continue"
        Me.btnGo.UseVisualStyleBackColor = True
        '
        'rbElev_ARP
        '
        Me.rbElev_ARP.AutoSize = True
        Me.rbElev_ARP.Location = New System.Drawing.Point(25, 17)
        Me.rbElev_ARP.Name = "rbElev_ARP"
        Me.rbElev_ARP.Size = New System.Drawing.Size(155, 17)
        Me.rbElev_ARP.TabIndex = 1
        Me.rbElev_ARP.TabStop = True
        Me.rbElev_ARP.Text = "ARP Elevation, Full Visibility"
        Me.rbElev_ARP.UseVisualStyleBackColor = True
        '
        'rbSpecial
        '
        Me.rbSpecial.AutoSize = True
        Me.rbSpecial.Location = New System.Drawing.Point(25, 67)
        Me.rbSpecial.Name = "rbSpecial"
        Me.rbSpecial.Size = New System.Drawing.Size(14, 13)
        Me.rbSpecial.TabIndex = 2
        Me.rbSpecial.TabStop = True
        Me.rbSpecial.UseVisualStyleBackColor = True
        '
        'tbVisibility_Lines
        '
        Me.tbVisibility_Lines.Location = New System.Drawing.Point(13, 13)
        Me.tbVisibility_Lines.Name = "tbVisibility_Lines"
        Me.tbVisibility_Lines.Size = New System.Drawing.Size(49, 20)
        Me.tbVisibility_Lines.TabIndex = 3
        '
        'tbVisibility_Polys
        '
        Me.tbVisibility_Polys.Location = New System.Drawing.Point(13, 46)
        Me.tbVisibility_Polys.Name = "tbVisibility_Polys"
        Me.tbVisibility_Polys.Size = New System.Drawing.Size(49, 20)
        Me.tbVisibility_Polys.TabIndex = 4
        '
        'lblLineVisibility
        '
        Me.lblLineVisibility.AutoSize = True
        Me.lblLineVisibility.Location = New System.Drawing.Point(68, 16)
        Me.lblLineVisibility.Name = "lblLineVisibility"
        Me.lblLineVisibility.Size = New System.Drawing.Size(86, 13)
        Me.lblLineVisibility.TabIndex = 5
        Me.lblLineVisibility.Text = "Line Visibility (m.)"
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(68, 49)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(86, 13)
        Me.Label1.TabIndex = 7
        Me.Label1.Text = "Poly Visibility (m.)"
        '
        'lblGroupSize
        '
        Me.lblGroupSize.AutoSize = True
        Me.lblGroupSize.Location = New System.Drawing.Point(68, 79)
        Me.lblGroupSize.Name = "lblGroupSize"
        Me.lblGroupSize.Size = New System.Drawing.Size(104, 13)
        Me.lblGroupSize.TabIndex = 9
        Me.lblGroupSize.Text = "Auto Group Size (m.)"
        '
        'tbGroupSize
        '
        Me.tbGroupSize.Location = New System.Drawing.Point(13, 76)
        Me.tbGroupSize.Name = "tbGroupSize"
        Me.tbGroupSize.Size = New System.Drawing.Size(49, 20)
        Me.tbGroupSize.TabIndex = 8
        '
        'gbSpecial
        '
        Me.gbSpecial.Controls.Add(Me.Label2)
        Me.gbSpecial.Controls.Add(Me.lblSpecial)
        Me.gbSpecial.Controls.Add(Me.lblGroupSize)
        Me.gbSpecial.Controls.Add(Me.tbVisibility_Lines)
        Me.gbSpecial.Controls.Add(Me.tbGroupSize)
        Me.gbSpecial.Controls.Add(Me.tbVisibility_Polys)
        Me.gbSpecial.Controls.Add(Me.Label1)
        Me.gbSpecial.Controls.Add(Me.lblLineVisibility)
        Me.gbSpecial.Location = New System.Drawing.Point(45, 55)
        Me.gbSpecial.Name = "gbSpecial"
        Me.gbSpecial.Size = New System.Drawing.Size(178, 145)
        Me.gbSpecial.TabIndex = 10
        Me.gbSpecial.TabStop = False
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(24, 121)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(106, 13)
        Me.Label2.TabIndex = 11
        Me.Label2.Text = "to exclude parameter"
        '
        'lblSpecial
        '
        Me.lblSpecial.AutoSize = True
        Me.lblSpecial.Location = New System.Drawing.Point(15, 108)
        Me.lblSpecial.Name = "lblSpecial"
        Me.lblSpecial.Size = New System.Drawing.Size(129, 13)
        Me.lblSpecial.TabIndex = 10
        Me.lblSpecial.Text = "Enter ""0"" or clear text box"
        '
        'rbElev_Local
        '
        Me.rbElev_Local.AutoSize = True
        Me.rbElev_Local.Location = New System.Drawing.Point(25, 40)
        Me.rbElev_Local.Name = "rbElev_Local"
        Me.rbElev_Local.Size = New System.Drawing.Size(159, 17)
        Me.rbElev_Local.TabIndex = 11
        Me.rbElev_Local.TabStop = True
        Me.rbElev_Local.Text = "Local Elevation, Full Visibility"
        Me.rbElev_Local.UseVisualStyleBackColor = True
        '
        'chkDX10
        '
        Me.chkDX10.AutoSize = True
        Me.chkDX10.Location = New System.Drawing.Point(152, 216)
        Me.chkDX10.Name = "chkDX10"
        Me.chkDX10.Size = New System.Drawing.Size(71, 17)
        Me.chkDX10.TabIndex = 12
        Me.chkDX10.Text = "for DX-10"
        Me.chkDX10.UseVisualStyleBackColor = True
        '
        'tbOffset
        '
        Me.tbOffset.Location = New System.Drawing.Point(141, 248)
        Me.tbOffset.Name = "tbOffset"
        Me.tbOffset.Size = New System.Drawing.Size(47, 20)
        Me.tbOffset.TabIndex = 13
        '
        'lblOffset
        '
        Me.lblOffset.AutoSize = True
        Me.lblOffset.Location = New System.Drawing.Point(21, 251)
        Me.lblOffset.Name = "lblOffset"
        Me.lblOffset.Size = New System.Drawing.Size(114, 13)
        Me.lblOffset.TabIndex = 14
        Me.lblOffset.Text = "Offset GP Elevation by"
        '
        'lblOffset_mm
        '
        Me.lblOffset_mm.AutoSize = True
        Me.lblOffset_mm.Location = New System.Drawing.Point(194, 251)
        Me.lblOffset_mm.Name = "lblOffset_mm"
        Me.lblOffset_mm.Size = New System.Drawing.Size(26, 13)
        Me.lblOffset_mm.TabIndex = 15
        Me.lblOffset_mm.Text = "mm."
        '
        'chkIllum
        '
        Me.chkIllum.AutoSize = True
        Me.chkIllum.Location = New System.Drawing.Point(25, 216)
        Me.chkIllum.Name = "chkIllum"
        Me.chkIllum.Size = New System.Drawing.Size(78, 17)
        Me.chkIllum.TabIndex = 16
        Me.chkIllum.Text = "Illumination"
        Me.chkIllum.UseVisualStyleBackColor = True
        '
        'chkFS8
        '
        Me.chkFS8.AutoSize = True
        Me.chkFS8.Location = New System.Drawing.Point(58, 287)
        Me.chkFS8.Name = "chkFS8"
        Me.chkFS8.Size = New System.Drawing.Size(141, 17)
        Me.chkFS8.TabIndex = 17
        Me.chkFS8.Text = "Generate FS8-Style GPs"
        Me.chkFS8.UseVisualStyleBackColor = True
        '
        'Generate_BGL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(251, 361)
        Me.Controls.Add(Me.chkFS8)
        Me.Controls.Add(Me.chkIllum)
        Me.Controls.Add(Me.lblOffset_mm)
        Me.Controls.Add(Me.tbOffset)
        Me.Controls.Add(Me.lblOffset)
        Me.Controls.Add(Me.chkDX10)
        Me.Controls.Add(Me.rbElev_Local)
        Me.Controls.Add(Me.gbSpecial)
        Me.Controls.Add(Me.rbSpecial)
        Me.Controls.Add(Me.rbElev_ARP)
        Me.Controls.Add(Me.btnGo)
        Me.Name = "Generate_BGL"
        Me.Text = "Generate_ASM"
        Me.gbSpecial.ResumeLayout(False)
        Me.gbSpecial.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnGo As System.Windows.Forms.Button
    Friend WithEvents rbElev_ARP As System.Windows.Forms.RadioButton
    Friend WithEvents rbSpecial As System.Windows.Forms.RadioButton
    Friend WithEvents tbVisibility_Lines As System.Windows.Forms.TextBox
    Friend WithEvents tbVisibility_Polys As System.Windows.Forms.TextBox
    Friend WithEvents lblLineVisibility As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblGroupSize As System.Windows.Forms.Label
    Friend WithEvents tbGroupSize As System.Windows.Forms.TextBox
    Friend WithEvents gbSpecial As System.Windows.Forms.GroupBox
    Friend WithEvents lblSpecial As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents rbElev_Local As System.Windows.Forms.RadioButton
    Friend WithEvents chkDX10 As System.Windows.Forms.CheckBox
    Friend WithEvents tbOffset As System.Windows.Forms.TextBox
    Friend WithEvents lblOffset As System.Windows.Forms.Label
    Friend WithEvents lblOffset_mm As System.Windows.Forms.Label
    Friend WithEvents chkIllum As System.Windows.Forms.CheckBox
    Friend WithEvents chkFS8 As System.Windows.Forms.CheckBox
End Class
