<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class TextureEditor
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
        Me.cbTexture = New System.Windows.Forms.ComboBox()
        Me.gbUniform = New System.Windows.Forms.GroupBox()
        Me.rbUniform_No = New System.Windows.Forms.RadioButton()
        Me.rbUniform_Yes = New System.Windows.Forms.RadioButton()
        Me.tbWidth = New System.Windows.Forms.TextBox()
        Me.lblWidth = New System.Windows.Forms.Label()
        Me.lblHeight = New System.Windows.Forms.Label()
        Me.tbHeight = New System.Windows.Forms.TextBox()
        Me.gbDim = New System.Windows.Forms.GroupBox()
        Me.rbDim_M = New System.Windows.Forms.RadioButton()
        Me.rbDim_Ft = New System.Windows.Forms.RadioButton()
        Me.lblPatternDef = New System.Windows.Forms.Label()
        Me.cbStyle = New System.Windows.Forms.ComboBox()
        Me.gbOrient = New System.Windows.Forms.GroupBox()
        Me.rbOrient_V = New System.Windows.Forms.RadioButton()
        Me.rbOrient_H = New System.Windows.Forms.RadioButton()
        Me.lblWH = New System.Windows.Forms.Label()
        Me.tbWH = New System.Windows.Forms.TextBox()
        Me.lblStart = New System.Windows.Forms.Label()
        Me.tbStart = New System.Windows.Forms.TextBox()
        Me.btnGo = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.lblTextureDef = New System.Windows.Forms.Label()
        Me.lblListPosn_Line = New System.Windows.Forms.Label()
        Me.tbListPosn_Line = New System.Windows.Forms.TextBox()
        Me.btnDelete = New System.Windows.Forms.Button()
        Me.lblListPosn_Texture = New System.Windows.Forms.Label()
        Me.tbListPosn_Texture = New System.Windows.Forms.TextBox()
        Me.gbUniform.SuspendLayout()
        Me.gbDim.SuspendLayout()
        Me.gbOrient.SuspendLayout()
        Me.SuspendLayout()
        '
        'cbTexture
        '
        Me.cbTexture.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cbTexture.FormattingEnabled = True
        Me.cbTexture.Location = New System.Drawing.Point(31, 40)
        Me.cbTexture.Name = "cbTexture"
        Me.cbTexture.Size = New System.Drawing.Size(213, 21)
        Me.cbTexture.TabIndex = 0
        '
        'gbUniform
        '
        Me.gbUniform.Controls.Add(Me.rbUniform_No)
        Me.gbUniform.Controls.Add(Me.rbUniform_Yes)
        Me.gbUniform.Location = New System.Drawing.Point(270, 30)
        Me.gbUniform.Name = "gbUniform"
        Me.gbUniform.Size = New System.Drawing.Size(100, 40)
        Me.gbUniform.TabIndex = 1
        Me.gbUniform.TabStop = False
        Me.gbUniform.Text = "to be Tiled"
        '
        'rbUniform_No
        '
        Me.rbUniform_No.AutoSize = True
        Me.rbUniform_No.Location = New System.Drawing.Point(59, 14)
        Me.rbUniform_No.Name = "rbUniform_No"
        Me.rbUniform_No.Size = New System.Drawing.Size(39, 17)
        Me.rbUniform_No.TabIndex = 2
        Me.rbUniform_No.TabStop = True
        Me.rbUniform_No.Text = "No"
        Me.rbUniform_No.UseVisualStyleBackColor = True
        '
        'rbUniform_Yes
        '
        Me.rbUniform_Yes.AutoSize = True
        Me.rbUniform_Yes.Location = New System.Drawing.Point(10, 15)
        Me.rbUniform_Yes.Name = "rbUniform_Yes"
        Me.rbUniform_Yes.Size = New System.Drawing.Size(43, 17)
        Me.rbUniform_Yes.TabIndex = 0
        Me.rbUniform_Yes.TabStop = True
        Me.rbUniform_Yes.Text = "Yes"
        Me.rbUniform_Yes.UseVisualStyleBackColor = True
        '
        'tbWidth
        '
        Me.tbWidth.Location = New System.Drawing.Point(31, 87)
        Me.tbWidth.Name = "tbWidth"
        Me.tbWidth.Size = New System.Drawing.Size(42, 20)
        Me.tbWidth.TabIndex = 2
        '
        'lblWidth
        '
        Me.lblWidth.AutoSize = True
        Me.lblWidth.Location = New System.Drawing.Point(36, 71)
        Me.lblWidth.Name = "lblWidth"
        Me.lblWidth.Size = New System.Drawing.Size(35, 13)
        Me.lblWidth.TabIndex = 3
        Me.lblWidth.Text = "Width"
        '
        'lblHeight
        '
        Me.lblHeight.AutoSize = True
        Me.lblHeight.Location = New System.Drawing.Point(93, 71)
        Me.lblHeight.Name = "lblHeight"
        Me.lblHeight.Size = New System.Drawing.Size(38, 13)
        Me.lblHeight.TabIndex = 5
        Me.lblHeight.Text = "Height"
        '
        'tbHeight
        '
        Me.tbHeight.Location = New System.Drawing.Point(89, 87)
        Me.tbHeight.Name = "tbHeight"
        Me.tbHeight.Size = New System.Drawing.Size(42, 20)
        Me.tbHeight.TabIndex = 4
        '
        'gbDim
        '
        Me.gbDim.Controls.Add(Me.rbDim_M)
        Me.gbDim.Controls.Add(Me.rbDim_Ft)
        Me.gbDim.Location = New System.Drawing.Point(155, 73)
        Me.gbDim.Name = "gbDim"
        Me.gbDim.Size = New System.Drawing.Size(89, 40)
        Me.gbDim.TabIndex = 6
        Me.gbDim.TabStop = False
        '
        'rbDim_M
        '
        Me.rbDim_M.AutoSize = True
        Me.rbDim_M.Location = New System.Drawing.Point(50, 15)
        Me.rbDim_M.Name = "rbDim_M"
        Me.rbDim_M.Size = New System.Drawing.Size(37, 17)
        Me.rbDim_M.TabIndex = 2
        Me.rbDim_M.TabStop = True
        Me.rbDim_M.Text = "M."
        Me.rbDim_M.UseVisualStyleBackColor = True
        '
        'rbDim_Ft
        '
        Me.rbDim_Ft.AutoSize = True
        Me.rbDim_Ft.Location = New System.Drawing.Point(10, 15)
        Me.rbDim_Ft.Name = "rbDim_Ft"
        Me.rbDim_Ft.Size = New System.Drawing.Size(34, 17)
        Me.rbDim_Ft.TabIndex = 0
        Me.rbDim_Ft.TabStop = True
        Me.rbDim_Ft.Text = "Ft"
        Me.rbDim_Ft.UseVisualStyleBackColor = True
        '
        'lblPatternDef
        '
        Me.lblPatternDef.AutoSize = True
        Me.lblPatternDef.Location = New System.Drawing.Point(28, 129)
        Me.lblPatternDef.Name = "lblPatternDef"
        Me.lblPatternDef.Size = New System.Drawing.Size(346, 13)
        Me.lblPatternDef.TabIndex = 7
        Me.lblPatternDef.Text = "---------------------------------------  Line Style Definition  ---------------------------------------"
        '
        'cbStyle
        '
        Me.cbStyle.FormattingEnabled = True
        Me.cbStyle.Location = New System.Drawing.Point(31, 154)
        Me.cbStyle.Name = "cbStyle"
        Me.cbStyle.Size = New System.Drawing.Size(213, 21)
        Me.cbStyle.TabIndex = 8
        '
        'gbOrient
        '
        Me.gbOrient.Controls.Add(Me.rbOrient_V)
        Me.gbOrient.Controls.Add(Me.rbOrient_H)
        Me.gbOrient.Location = New System.Drawing.Point(61, 184)
        Me.gbOrient.Name = "gbOrient"
        Me.gbOrient.Size = New System.Drawing.Size(147, 40)
        Me.gbOrient.TabIndex = 9
        Me.gbOrient.TabStop = False
        Me.gbOrient.Text = "Style Orientation"
        '
        'rbOrient_V
        '
        Me.rbOrient_V.AutoSize = True
        Me.rbOrient_V.Location = New System.Drawing.Point(94, 15)
        Me.rbOrient_V.Name = "rbOrient_V"
        Me.rbOrient_V.Size = New System.Drawing.Size(47, 17)
        Me.rbOrient_V.TabIndex = 2
        Me.rbOrient_V.TabStop = True
        Me.rbOrient_V.Text = "Vert."
        Me.rbOrient_V.UseVisualStyleBackColor = True
        '
        'rbOrient_H
        '
        Me.rbOrient_H.AutoSize = True
        Me.rbOrient_H.Location = New System.Drawing.Point(10, 15)
        Me.rbOrient_H.Name = "rbOrient_H"
        Me.rbOrient_H.Size = New System.Drawing.Size(72, 17)
        Me.rbOrient_H.TabIndex = 0
        Me.rbOrient_H.TabStop = True
        Me.rbOrient_H.Text = "Horizontal"
        Me.rbOrient_H.UseVisualStyleBackColor = True
        '
        'lblWH
        '
        Me.lblWH.AutoSize = True
        Me.lblWH.Location = New System.Drawing.Point(254, 184)
        Me.lblWH.Name = "lblWH"
        Me.lblWH.Size = New System.Drawing.Size(71, 13)
        Me.lblWH.TabIndex = 13
        Me.lblWH.Text = "Width/Height"
        '
        'tbWH
        '
        Me.tbWH.Location = New System.Drawing.Point(329, 181)
        Me.tbWH.Name = "tbWH"
        Me.tbWH.Size = New System.Drawing.Size(42, 20)
        Me.tbWH.TabIndex = 12
        '
        'lblStart
        '
        Me.lblStart.AutoSize = True
        Me.lblStart.Location = New System.Drawing.Point(271, 157)
        Me.lblStart.Name = "lblStart"
        Me.lblStart.Size = New System.Drawing.Size(54, 13)
        Me.lblStart.TabIndex = 11
        Me.lblStart.Text = "Start Pixel"
        '
        'tbStart
        '
        Me.tbStart.Location = New System.Drawing.Point(329, 154)
        Me.tbStart.Name = "tbStart"
        Me.tbStart.Size = New System.Drawing.Size(42, 20)
        Me.tbStart.TabIndex = 10
        '
        'btnGo
        '
        Me.btnGo.Location = New System.Drawing.Point(12, 244)
        Me.btnGo.Name = "btnGo"
        Me.btnGo.Size = New System.Drawing.Size(149, 36)
        Me.btnGo.TabIndex = 14
        Me.btnGo.Text = "Update Definition Files"
        Me.btnGo.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(314, 244)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(79, 36)
        Me.btnCancel.TabIndex = 15
        Me.btnCancel.Text = "Close"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'lblTextureDef
        '
        Me.lblTextureDef.AutoSize = True
        Me.lblTextureDef.Location = New System.Drawing.Point(28, 14)
        Me.lblTextureDef.Name = "lblTextureDef"
        Me.lblTextureDef.Size = New System.Drawing.Size(345, 13)
        Me.lblTextureDef.TabIndex = 16
        Me.lblTextureDef.Text = "-----------------------------------------  Texture Definition  ----------------------------------------"
        '
        'lblListPosn_Line
        '
        Me.lblListPosn_Line.AutoSize = True
        Me.lblListPosn_Line.Location = New System.Drawing.Point(252, 210)
        Me.lblListPosn_Line.Name = "lblListPosn_Line"
        Me.lblListPosn_Line.Size = New System.Drawing.Size(74, 13)
        Me.lblListPosn_Line.TabIndex = 18
        Me.lblListPosn_Line.Text = "Insert at Pos'n"
        '
        'tbListPosn_Line
        '
        Me.tbListPosn_Line.Location = New System.Drawing.Point(329, 207)
        Me.tbListPosn_Line.Name = "tbListPosn_Line"
        Me.tbListPosn_Line.Size = New System.Drawing.Size(42, 20)
        Me.tbListPosn_Line.TabIndex = 17
        '
        'btnDelete
        '
        Me.btnDelete.Location = New System.Drawing.Point(183, 245)
        Me.btnDelete.Name = "btnDelete"
        Me.btnDelete.Size = New System.Drawing.Size(112, 36)
        Me.btnDelete.TabIndex = 19
        Me.btnDelete.Text = "Delete"
        Me.btnDelete.UseVisualStyleBackColor = True
        '
        'lblListPosn_Texture
        '
        Me.lblListPosn_Texture.AutoSize = True
        Me.lblListPosn_Texture.Location = New System.Drawing.Point(267, 92)
        Me.lblListPosn_Texture.Name = "lblListPosn_Texture"
        Me.lblListPosn_Texture.Size = New System.Drawing.Size(63, 13)
        Me.lblListPosn_Texture.TabIndex = 21
        Me.lblListPosn_Texture.Text = "Pos'n in List"
        '
        'tbListPosn_Texture
        '
        Me.tbListPosn_Texture.Location = New System.Drawing.Point(332, 87)
        Me.tbListPosn_Texture.Name = "tbListPosn_Texture"
        Me.tbListPosn_Texture.Size = New System.Drawing.Size(42, 20)
        Me.tbListPosn_Texture.TabIndex = 20
        '
        'TextureEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(405, 294)
        Me.Controls.Add(Me.lblListPosn_Texture)
        Me.Controls.Add(Me.tbListPosn_Texture)
        Me.Controls.Add(Me.btnDelete)
        Me.Controls.Add(Me.lblListPosn_Line)
        Me.Controls.Add(Me.tbListPosn_Line)
        Me.Controls.Add(Me.lblTextureDef)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnGo)
        Me.Controls.Add(Me.lblWH)
        Me.Controls.Add(Me.tbWH)
        Me.Controls.Add(Me.lblStart)
        Me.Controls.Add(Me.tbStart)
        Me.Controls.Add(Me.gbOrient)
        Me.Controls.Add(Me.cbStyle)
        Me.Controls.Add(Me.lblPatternDef)
        Me.Controls.Add(Me.gbDim)
        Me.Controls.Add(Me.lblHeight)
        Me.Controls.Add(Me.tbHeight)
        Me.Controls.Add(Me.lblWidth)
        Me.Controls.Add(Me.tbWidth)
        Me.Controls.Add(Me.gbUniform)
        Me.Controls.Add(Me.cbTexture)
        Me.Name = "TextureEditor"
        Me.Text = "TextureEditor"
        Me.gbUniform.ResumeLayout(False)
        Me.gbUniform.PerformLayout()
        Me.gbDim.ResumeLayout(False)
        Me.gbDim.PerformLayout()
        Me.gbOrient.ResumeLayout(False)
        Me.gbOrient.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cbTexture As System.Windows.Forms.ComboBox
    Friend WithEvents gbUniform As System.Windows.Forms.GroupBox
    Friend WithEvents rbUniform_No As System.Windows.Forms.RadioButton
    Friend WithEvents rbUniform_Yes As System.Windows.Forms.RadioButton
    Friend WithEvents tbWidth As System.Windows.Forms.TextBox
    Friend WithEvents lblWidth As System.Windows.Forms.Label
    Friend WithEvents lblHeight As System.Windows.Forms.Label
    Friend WithEvents tbHeight As System.Windows.Forms.TextBox
    Friend WithEvents gbDim As System.Windows.Forms.GroupBox
    Friend WithEvents rbDim_M As System.Windows.Forms.RadioButton
    Friend WithEvents rbDim_Ft As System.Windows.Forms.RadioButton
    Friend WithEvents lblPatternDef As System.Windows.Forms.Label
    Friend WithEvents cbStyle As System.Windows.Forms.ComboBox
    Friend WithEvents gbOrient As System.Windows.Forms.GroupBox
    Friend WithEvents rbOrient_V As System.Windows.Forms.RadioButton
    Friend WithEvents rbOrient_H As System.Windows.Forms.RadioButton
    Friend WithEvents lblWH As System.Windows.Forms.Label
    Friend WithEvents tbWH As System.Windows.Forms.TextBox
    Friend WithEvents lblStart As System.Windows.Forms.Label
    Friend WithEvents tbStart As System.Windows.Forms.TextBox
    Friend WithEvents btnGo As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents lblTextureDef As System.Windows.Forms.Label
    Friend WithEvents lblListPosn_Line As System.Windows.Forms.Label
    Friend WithEvents tbListPosn_Line As System.Windows.Forms.TextBox
    Friend WithEvents btnDelete As System.Windows.Forms.Button
    Friend WithEvents lblListPosn_Texture As System.Windows.Forms.Label
    Friend WithEvents tbListPosn_Texture As System.Windows.Forms.TextBox
End Class
