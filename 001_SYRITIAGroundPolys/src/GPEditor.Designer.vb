Partial Class GPEditor
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()

        ' Needed for resource localization in Designer
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(GPEditor))
        Me.btnSave = New System.Windows.Forms.Button()
        Me.lblTexture_Main = New System.Windows.Forms.Label()
        Me.tb_U = New System.Windows.Forms.TextBox()
        Me.lbl_U = New System.Windows.Forms.Label()
        Me.tb_V = New System.Windows.Forms.TextBox()
        Me.lbl_V = New System.Windows.Forms.Label()
        Me.cbTexture_Main = New System.Windows.Forms.ComboBox()
        Me.btnUndo = New System.Windows.Forms.Button()
        Me.gbUV = New System.Windows.Forms.GroupBox()
        Me.rbUV_Decimal = New System.Windows.Forms.RadioButton()
        Me.rbUV_Pixels = New System.Windows.Forms.RadioButton()
        Me.gbDim = New System.Windows.Forms.GroupBox()
        Me.rbM = New System.Windows.Forms.RadioButton()
        Me.rbFt = New System.Windows.Forms.RadioButton()
        Me.lblLineWidth = New System.Windows.Forms.Label()
        Me.lblBackWidth = New System.Windows.Forms.Label()
        Me.tbBackWidth = New System.Windows.Forms.TextBox()
        Me.tbLineWidth = New System.Windows.Forms.TextBox()
        Me.btnReset = New System.Windows.Forms.Button()
        Me.tbLayer = New System.Windows.Forms.TextBox()
        Me.lblLayer = New System.Windows.Forms.Label()
        Me.cbTexture_Back = New System.Windows.Forms.ComboBox()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.btnColor_Vertices_Sel = New System.Windows.Forms.Button()
        Me.btnRotate_Freehand = New System.Windows.Forms.Button()
        Me.btnRotate_90CW = New System.Windows.Forms.Button()
        Me.btnRotate_90CCW = New System.Windows.Forms.Button()
        Me.btnRotate_180 = New System.Windows.Forms.Button()
        Me.btnFlip_H = New System.Windows.Forms.Button()
        Me.btnFlip_V = New System.Windows.Forms.Button()
        Me.btnColor_Lines = New System.Windows.Forms.Button()
        Me.btnDrag_H = New System.Windows.Forms.Button()
        Me.btnDrag_V = New System.Windows.Forms.Button()
        Me.btnResize = New System.Windows.Forms.Button()
        Me.btnResize_H = New System.Windows.Forms.Button()
        Me.btnResize_V = New System.Windows.Forms.Button()
        Me.btnColor_Vertices_Unsel = New System.Windows.Forms.Button()
        Me.btnDrag = New System.Windows.Forms.Button()
        Me.btnZoomOut = New System.Windows.Forms.Button()
        Me.btnZoomIn = New System.Windows.Forms.Button()
        Me.pbData = New System.Windows.Forms.PictureBox()
        Me.lblTexture_Back = New System.Windows.Forms.Label()
        Me.gbZoom = New System.Windows.Forms.GroupBox()
        Me.gbColor = New System.Windows.Forms.GroupBox()
        Me.btnColor_BG = New System.Windows.Forms.Button()
        Me.gbFlip = New System.Windows.Forms.GroupBox()
        Me.gbRotate = New System.Windows.Forms.GroupBox()
        Me.gbResize = New System.Windows.Forms.GroupBox()
        Me.gbDrag = New System.Windows.Forms.GroupBox()
        Me.tbTextureSize_X = New System.Windows.Forms.TextBox()
        Me.tbTextureSize_Y = New System.Windows.Forms.TextBox()
        Me.lblTextureSize_Y = New System.Windows.Forms.Label()
        Me.lblTextureSize = New System.Windows.Forms.Label()
        Me.cbLineType = New System.Windows.Forms.ComboBox()
        Me.lblLineType = New System.Windows.Forms.Label()
        Me.btnDefaultLayer = New System.Windows.Forms.Button()
        Me.lblGroup = New System.Windows.Forms.Label()
        Me.tbGroup = New System.Windows.Forms.TextBox()
        Me.cbMaterial = New System.Windows.Forms.ComboBox()
        Me.lblMaterial = New System.Windows.Forms.Label()
        Me.chkTile = New System.Windows.Forms.CheckBox()
        Me.btnSelectAll = New System.Windows.Forms.Button()
        Me.gbUV.SuspendLayout()
        Me.gbDim.SuspendLayout()
        CType(Me.pbData, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.gbZoom.SuspendLayout()
        Me.gbColor.SuspendLayout()
        Me.gbFlip.SuspendLayout()
        Me.gbRotate.SuspendLayout()
        Me.gbResize.SuspendLayout()
        Me.gbDrag.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnSave
        '
        Me.btnSave.Location = New System.Drawing.Point(292, 699)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(72, 29)
        Me.btnSave.TabIndex = 7
        Me.btnSave.Text = "&OK"
        Me.btnSave.UseVisualStyleBackColor = True
        '
        'lblTexture_Main
        '
        Me.lblTexture_Main.AutoSize = True
        Me.lblTexture_Main.Location = New System.Drawing.Point(482, 9)
        Me.lblTexture_Main.Name = "lblTexture_Main"
        Me.lblTexture_Main.Size = New System.Drawing.Size(69, 13)
        Me.lblTexture_Main.TabIndex = 173
        Me.lblTexture_Main.Text = "Main Texture"
        '
        'tb_U
        '
        Me.tb_U.Location = New System.Drawing.Point(30, 13)
        Me.tb_U.Name = "tb_U"
        Me.tb_U.Size = New System.Drawing.Size(43, 20)
        Me.tb_U.TabIndex = 174
        '
        'lbl_U
        '
        Me.lbl_U.AutoSize = True
        Me.lbl_U.Location = New System.Drawing.Point(6, 16)
        Me.lbl_U.Name = "lbl_U"
        Me.lbl_U.Size = New System.Drawing.Size(15, 13)
        Me.lbl_U.TabIndex = 175
        Me.lbl_U.Text = "&U"
        '
        'tb_V
        '
        Me.tb_V.Location = New System.Drawing.Point(103, 16)
        Me.tb_V.Name = "tb_V"
        Me.tb_V.Size = New System.Drawing.Size(45, 20)
        Me.tb_V.TabIndex = 176
        '
        'lbl_V
        '
        Me.lbl_V.AutoSize = True
        Me.lbl_V.Location = New System.Drawing.Point(87, 19)
        Me.lbl_V.Name = "lbl_V"
        Me.lbl_V.Size = New System.Drawing.Size(14, 13)
        Me.lbl_V.TabIndex = 177
        Me.lbl_V.Text = "&V"
        '
        'cbTexture_Main
        '
        Me.cbTexture_Main.FormattingEnabled = True
        Me.cbTexture_Main.Location = New System.Drawing.Point(441, 24)
        Me.cbTexture_Main.Name = "cbTexture_Main"
        Me.cbTexture_Main.Size = New System.Drawing.Size(149, 21)
        Me.cbTexture_Main.TabIndex = 3
        '
        'btnUndo
        '
        Me.btnUndo.Location = New System.Drawing.Point(654, 697)
        Me.btnUndo.Name = "btnUndo"
        Me.btnUndo.Size = New System.Drawing.Size(72, 29)
        Me.btnUndo.TabIndex = 181
        Me.btnUndo.Text = "&Undo"
        Me.btnUndo.UseVisualStyleBackColor = True
        '
        'gbUV
        '
        Me.gbUV.Controls.Add(Me.rbUV_Decimal)
        Me.gbUV.Controls.Add(Me.rbUV_Pixels)
        Me.gbUV.Controls.Add(Me.lbl_U)
        Me.gbUV.Controls.Add(Me.tb_U)
        Me.gbUV.Controls.Add(Me.tb_V)
        Me.gbUV.Controls.Add(Me.lbl_V)
        Me.gbUV.Location = New System.Drawing.Point(11, 647)
        Me.gbUV.Name = "gbUV"
        Me.gbUV.Size = New System.Drawing.Size(314, 44)
        Me.gbUV.TabIndex = 183
        Me.gbUV.TabStop = False
        '
        'rbUV_Decimal
        '
        Me.rbUV_Decimal.AutoSize = True
        Me.rbUV_Decimal.Location = New System.Drawing.Point(178, 17)
        Me.rbUV_Decimal.Name = "rbUV_Decimal"
        Me.rbUV_Decimal.Size = New System.Drawing.Size(63, 17)
        Me.rbUV_Decimal.TabIndex = 100
        Me.rbUV_Decimal.TabStop = True
        Me.rbUV_Decimal.Text = "Decimal"
        Me.rbUV_Decimal.UseVisualStyleBackColor = True
        '
        'rbUV_Pixels
        '
        Me.rbUV_Pixels.AutoSize = True
        Me.rbUV_Pixels.Location = New System.Drawing.Point(250, 17)
        Me.rbUV_Pixels.Name = "rbUV_Pixels"
        Me.rbUV_Pixels.Size = New System.Drawing.Size(52, 17)
        Me.rbUV_Pixels.TabIndex = 101
        Me.rbUV_Pixels.TabStop = True
        Me.rbUV_Pixels.Text = "Pixels"
        Me.rbUV_Pixels.UseVisualStyleBackColor = True
        '
        'gbDim
        '
        Me.gbDim.Controls.Add(Me.rbM)
        Me.gbDim.Controls.Add(Me.rbFt)
        Me.gbDim.Location = New System.Drawing.Point(641, 647)
        Me.gbDim.Name = "gbDim"
        Me.gbDim.Size = New System.Drawing.Size(104, 44)
        Me.gbDim.TabIndex = 184
        Me.gbDim.TabStop = False
        '
        'rbM
        '
        Me.rbM.AutoSize = True
        Me.rbM.Location = New System.Drawing.Point(52, 16)
        Me.rbM.Name = "rbM"
        Me.rbM.Size = New System.Drawing.Size(37, 17)
        Me.rbM.TabIndex = 104
        Me.rbM.TabStop = True
        Me.rbM.Text = "&M."
        Me.rbM.UseVisualStyleBackColor = True
        '
        'rbFt
        '
        Me.rbFt.AutoSize = True
        Me.rbFt.Location = New System.Drawing.Point(11, 16)
        Me.rbFt.Name = "rbFt"
        Me.rbFt.Size = New System.Drawing.Size(37, 17)
        Me.rbFt.TabIndex = 0
        Me.rbFt.TabStop = True
        Me.rbFt.Text = "&Ft."
        Me.rbFt.UseVisualStyleBackColor = True
        '
        'lblLineWidth
        '
        Me.lblLineWidth.AutoSize = True
        Me.lblLineWidth.Location = New System.Drawing.Point(147, 35)
        Me.lblLineWidth.Name = "lblLineWidth"
        Me.lblLineWidth.Size = New System.Drawing.Size(76, 13)
        Me.lblLineWidth.TabIndex = 175
        Me.lblLineWidth.Text = "Line &Width (Ft)"
        '
        'lblBackWidth
        '
        Me.lblBackWidth.AutoSize = True
        Me.lblBackWidth.Location = New System.Drawing.Point(750, 8)
        Me.lblBackWidth.Name = "lblBackWidth"
        Me.lblBackWidth.Size = New System.Drawing.Size(83, 13)
        Me.lblBackWidth.TabIndex = 194
        Me.lblBackWidth.Text = "Width of Outline"
        '
        'tbBackWidth
        '
        Me.tbBackWidth.Location = New System.Drawing.Point(774, 24)
        Me.tbBackWidth.Name = "tbBackWidth"
        Me.tbBackWidth.Size = New System.Drawing.Size(34, 20)
        Me.tbBackWidth.TabIndex = 5
        '
        'tbLineWidth
        '
        Me.tbLineWidth.Location = New System.Drawing.Point(229, 32)
        Me.tbLineWidth.Name = "tbLineWidth"
        Me.tbLineWidth.Size = New System.Drawing.Size(44, 20)
        Me.tbLineWidth.TabIndex = 2
        '
        'btnReset
        '
        Me.btnReset.Location = New System.Drawing.Point(17, 697)
        Me.btnReset.Name = "btnReset"
        Me.btnReset.Size = New System.Drawing.Size(107, 29)
        Me.btnReset.TabIndex = 185
        Me.btnReset.Text = "&Reset"
        Me.btnReset.UseVisualStyleBackColor = True
        '
        'tbLayer
        '
        Me.tbLayer.Location = New System.Drawing.Point(22, 25)
        Me.tbLayer.Name = "tbLayer"
        Me.tbLayer.Size = New System.Drawing.Size(30, 20)
        Me.tbLayer.TabIndex = 1
        '
        'lblLayer
        '
        Me.lblLayer.AutoSize = True
        Me.lblLayer.Location = New System.Drawing.Point(19, 9)
        Me.lblLayer.Name = "lblLayer"
        Me.lblLayer.Size = New System.Drawing.Size(69, 13)
        Me.lblLayer.TabIndex = 187
        Me.lblLayer.Text = "Design Layer"
        '
        'cbTexture_Back
        '
        Me.cbTexture_Back.FormattingEnabled = True
        Me.cbTexture_Back.Location = New System.Drawing.Point(842, 24)
        Me.cbTexture_Back.Name = "cbTexture_Back"
        Me.cbTexture_Back.Size = New System.Drawing.Size(149, 21)
        Me.cbTexture_Back.TabIndex = 6
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(388, 699)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(72, 29)
        Me.btnCancel.TabIndex = 8
        Me.btnCancel.Text = "C&ancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'btnColor_Vertices_Sel
        '
        Me.btnColor_Vertices_Sel.Image = CType(resources.GetObject("btnColor_Vertices_Sel.Image"), System.Drawing.Image)
        Me.btnColor_Vertices_Sel.Location = New System.Drawing.Point(41, 15)
        Me.btnColor_Vertices_Sel.Name = "btnColor_Vertices_Sel"
        Me.btnColor_Vertices_Sel.Size = New System.Drawing.Size(32, 32)
        Me.btnColor_Vertices_Sel.TabIndex = 235
        Me.btnColor_Vertices_Sel.UseVisualStyleBackColor = True
        '
        'btnRotate_Freehand
        '
        Me.btnRotate_Freehand.Image = CType(resources.GetObject("btnRotate_Freehand.Image"), System.Drawing.Image)
        Me.btnRotate_Freehand.Location = New System.Drawing.Point(5, 15)
        Me.btnRotate_Freehand.Name = "btnRotate_Freehand"
        Me.btnRotate_Freehand.Size = New System.Drawing.Size(32, 32)
        Me.btnRotate_Freehand.TabIndex = 234
        Me.btnRotate_Freehand.UseVisualStyleBackColor = True
        '
        'btnRotate_90CW
        '
        Me.btnRotate_90CW.Image = CType(resources.GetObject("btnRotate_90CW.Image"), System.Drawing.Image)
        Me.btnRotate_90CW.Location = New System.Drawing.Point(41, 15)
        Me.btnRotate_90CW.Name = "btnRotate_90CW"
        Me.btnRotate_90CW.Size = New System.Drawing.Size(32, 32)
        Me.btnRotate_90CW.TabIndex = 233
        Me.btnRotate_90CW.UseVisualStyleBackColor = True
        '
        'btnRotate_90CCW
        '
        Me.btnRotate_90CCW.Image = CType(resources.GetObject("btnRotate_90CCW.Image"), System.Drawing.Image)
        Me.btnRotate_90CCW.Location = New System.Drawing.Point(77, 15)
        Me.btnRotate_90CCW.Name = "btnRotate_90CCW"
        Me.btnRotate_90CCW.Size = New System.Drawing.Size(32, 32)
        Me.btnRotate_90CCW.TabIndex = 232
        Me.btnRotate_90CCW.UseVisualStyleBackColor = True
        '
        'btnRotate_180
        '
        Me.btnRotate_180.Image = CType(resources.GetObject("btnRotate_180.Image"), System.Drawing.Image)
        Me.btnRotate_180.Location = New System.Drawing.Point(113, 15)
        Me.btnRotate_180.Name = "btnRotate_180"
        Me.btnRotate_180.Size = New System.Drawing.Size(32, 32)
        Me.btnRotate_180.TabIndex = 231
        Me.btnRotate_180.UseVisualStyleBackColor = True
        '
        'btnFlip_H
        '
        Me.btnFlip_H.Image = CType(resources.GetObject("btnFlip_H.Image"), System.Drawing.Image)
        Me.btnFlip_H.Location = New System.Drawing.Point(5, 15)
        Me.btnFlip_H.Name = "btnFlip_H"
        Me.btnFlip_H.Size = New System.Drawing.Size(32, 32)
        Me.btnFlip_H.TabIndex = 230
        Me.btnFlip_H.UseVisualStyleBackColor = True
        '
        'btnFlip_V
        '
        Me.btnFlip_V.Image = CType(resources.GetObject("btnFlip_V.Image"), System.Drawing.Image)
        Me.btnFlip_V.Location = New System.Drawing.Point(41, 15)
        Me.btnFlip_V.Name = "btnFlip_V"
        Me.btnFlip_V.Size = New System.Drawing.Size(32, 32)
        Me.btnFlip_V.TabIndex = 229
        Me.btnFlip_V.UseVisualStyleBackColor = True
        '
        'btnColor_Lines
        '
        Me.btnColor_Lines.Image = CType(resources.GetObject("btnColor_Lines.Image"), System.Drawing.Image)
        Me.btnColor_Lines.Location = New System.Drawing.Point(5, 15)
        Me.btnColor_Lines.Name = "btnColor_Lines"
        Me.btnColor_Lines.Size = New System.Drawing.Size(32, 32)
        Me.btnColor_Lines.TabIndex = 228
        Me.btnColor_Lines.UseVisualStyleBackColor = True
        '
        'btnDrag_H
        '
        Me.btnDrag_H.Image = CType(resources.GetObject("btnDrag_H.Image"), System.Drawing.Image)
        Me.btnDrag_H.Location = New System.Drawing.Point(41, 15)
        Me.btnDrag_H.Name = "btnDrag_H"
        Me.btnDrag_H.Size = New System.Drawing.Size(32, 32)
        Me.btnDrag_H.TabIndex = 227
        Me.btnDrag_H.UseVisualStyleBackColor = True
        '
        'btnDrag_V
        '
        Me.btnDrag_V.Image = CType(resources.GetObject("btnDrag_V.Image"), System.Drawing.Image)
        Me.btnDrag_V.Location = New System.Drawing.Point(77, 15)
        Me.btnDrag_V.Name = "btnDrag_V"
        Me.btnDrag_V.Size = New System.Drawing.Size(32, 32)
        Me.btnDrag_V.TabIndex = 226
        Me.btnDrag_V.UseVisualStyleBackColor = True
        '
        'btnResize
        '
        Me.btnResize.Image = CType(resources.GetObject("btnResize.Image"), System.Drawing.Image)
        Me.btnResize.Location = New System.Drawing.Point(5, 15)
        Me.btnResize.Name = "btnResize"
        Me.btnResize.Size = New System.Drawing.Size(32, 32)
        Me.btnResize.TabIndex = 225
        Me.btnResize.UseVisualStyleBackColor = True
        '
        'btnResize_H
        '
        Me.btnResize_H.Image = CType(resources.GetObject("btnResize_H.Image"), System.Drawing.Image)
        Me.btnResize_H.Location = New System.Drawing.Point(41, 15)
        Me.btnResize_H.Name = "btnResize_H"
        Me.btnResize_H.Size = New System.Drawing.Size(32, 32)
        Me.btnResize_H.TabIndex = 224
        Me.btnResize_H.UseVisualStyleBackColor = True
        '
        'btnResize_V
        '
        Me.btnResize_V.Image = CType(resources.GetObject("btnResize_V.Image"), System.Drawing.Image)
        Me.btnResize_V.Location = New System.Drawing.Point(77, 15)
        Me.btnResize_V.Name = "btnResize_V"
        Me.btnResize_V.Size = New System.Drawing.Size(32, 32)
        Me.btnResize_V.TabIndex = 223
        Me.btnResize_V.UseVisualStyleBackColor = True
        '
        'btnColor_Vertices_Unsel
        '
        Me.btnColor_Vertices_Unsel.Image = CType(resources.GetObject("btnColor_Vertices_Unsel.Image"), System.Drawing.Image)
        Me.btnColor_Vertices_Unsel.Location = New System.Drawing.Point(77, 15)
        Me.btnColor_Vertices_Unsel.Name = "btnColor_Vertices_Unsel"
        Me.btnColor_Vertices_Unsel.Size = New System.Drawing.Size(32, 32)
        Me.btnColor_Vertices_Unsel.TabIndex = 222
        Me.btnColor_Vertices_Unsel.UseVisualStyleBackColor = True
        '
        'btnDrag
        '
        Me.btnDrag.Image = CType(resources.GetObject("btnDrag.Image"), System.Drawing.Image)
        Me.btnDrag.Location = New System.Drawing.Point(5, 15)
        Me.btnDrag.Name = "btnDrag"
        Me.btnDrag.Size = New System.Drawing.Size(32, 32)
        Me.btnDrag.TabIndex = 221
        Me.btnDrag.UseVisualStyleBackColor = True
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
        'pbData
        '
        Me.pbData.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.pbData.Location = New System.Drawing.Point(17, 116)
        Me.pbData.Name = "pbData"
        Me.pbData.Size = New System.Drawing.Size(703, 520)
        Me.pbData.TabIndex = 241
        Me.pbData.TabStop = False
        '
        'lblTexture_Back
        '
        Me.lblTexture_Back.AutoSize = True
        Me.lblTexture_Back.Location = New System.Drawing.Point(863, 8)
        Me.lblTexture_Back.Name = "lblTexture_Back"
        Me.lblTexture_Back.Size = New System.Drawing.Size(109, 13)
        Me.lblTexture_Back.TabIndex = 242
        Me.lblTexture_Back.Text = "Back/Outline Texture"
        '
        'gbZoom
        '
        Me.gbZoom.Controls.Add(Me.btnZoomIn)
        Me.gbZoom.Controls.Add(Me.btnZoomOut)
        Me.gbZoom.Location = New System.Drawing.Point(693, 60)
        Me.gbZoom.Name = "gbZoom"
        Me.gbZoom.Size = New System.Drawing.Size(77, 52)
        Me.gbZoom.TabIndex = 243
        Me.gbZoom.TabStop = False
        Me.gbZoom.Text = "Zoom"
        '
        'gbColor
        '
        Me.gbColor.Controls.Add(Me.btnColor_BG)
        Me.gbColor.Controls.Add(Me.btnColor_Vertices_Unsel)
        Me.gbColor.Controls.Add(Me.btnColor_Lines)
        Me.gbColor.Controls.Add(Me.btnColor_Vertices_Sel)
        Me.gbColor.Location = New System.Drawing.Point(536, 60)
        Me.gbColor.Name = "gbColor"
        Me.gbColor.Size = New System.Drawing.Size(149, 52)
        Me.gbColor.TabIndex = 244
        Me.gbColor.TabStop = False
        Me.gbColor.Text = "Change Color"
        '
        'btnColor_BG
        '
        Me.btnColor_BG.Image = CType(resources.GetObject("btnColor_BG.Image"), System.Drawing.Image)
        Me.btnColor_BG.Location = New System.Drawing.Point(113, 15)
        Me.btnColor_BG.Name = "btnColor_BG"
        Me.btnColor_BG.Size = New System.Drawing.Size(32, 32)
        Me.btnColor_BG.TabIndex = 236
        Me.btnColor_BG.UseVisualStyleBackColor = True
        '
        'gbFlip
        '
        Me.gbFlip.Controls.Add(Me.btnFlip_V)
        Me.gbFlip.Controls.Add(Me.btnFlip_H)
        Me.gbFlip.Location = New System.Drawing.Point(444, 61)
        Me.gbFlip.Name = "gbFlip"
        Me.gbFlip.Size = New System.Drawing.Size(77, 52)
        Me.gbFlip.TabIndex = 245
        Me.gbFlip.TabStop = False
        Me.gbFlip.Text = "Flip"
        '
        'gbRotate
        '
        Me.gbRotate.Controls.Add(Me.btnRotate_180)
        Me.gbRotate.Controls.Add(Me.btnRotate_90CCW)
        Me.gbRotate.Controls.Add(Me.btnRotate_90CW)
        Me.gbRotate.Controls.Add(Me.btnRotate_Freehand)
        Me.gbRotate.Location = New System.Drawing.Point(263, 56)
        Me.gbRotate.Name = "gbRotate"
        Me.gbRotate.Size = New System.Drawing.Size(149, 52)
        Me.gbRotate.TabIndex = 246
        Me.gbRotate.TabStop = False
        Me.gbRotate.Text = "Rotate"
        '
        'gbResize
        '
        Me.gbResize.Controls.Add(Me.btnResize_V)
        Me.gbResize.Controls.Add(Me.btnResize_H)
        Me.gbResize.Controls.Add(Me.btnResize)
        Me.gbResize.Location = New System.Drawing.Point(137, 54)
        Me.gbResize.Name = "gbResize"
        Me.gbResize.Size = New System.Drawing.Size(113, 52)
        Me.gbResize.TabIndex = 247
        Me.gbResize.TabStop = False
        Me.gbResize.Text = "Resize"
        '
        'gbDrag
        '
        Me.gbDrag.Controls.Add(Me.btnDrag_V)
        Me.gbDrag.Controls.Add(Me.btnDrag)
        Me.gbDrag.Controls.Add(Me.btnDrag_H)
        Me.gbDrag.Location = New System.Drawing.Point(17, 54)
        Me.gbDrag.Name = "gbDrag"
        Me.gbDrag.Size = New System.Drawing.Size(113, 52)
        Me.gbDrag.TabIndex = 248
        Me.gbDrag.TabStop = False
        Me.gbDrag.Text = "Drag"
        '
        'tbTextureSize_X
        '
        Me.tbTextureSize_X.Location = New System.Drawing.Point(486, 660)
        Me.tbTextureSize_X.Name = "tbTextureSize_X"
        Me.tbTextureSize_X.Size = New System.Drawing.Size(BDR, 20)
        Me.tbTextureSize_X.TabIndex = 249
        '
        'tbTextureSize_Y
        '
        Me.tbTextureSize_Y.Location = New System.Drawing.Point(555, 660)
        Me.tbTextureSize_Y.Name = "tbTextureSize_Y"
        Me.tbTextureSize_Y.Size = New System.Drawing.Size(41, 20)
        Me.tbTextureSize_Y.TabIndex = 251
        '
        'lblTextureSize_Y
        '
        Me.lblTextureSize_Y.AutoSize = True
        Me.lblTextureSize_Y.Location = New System.Drawing.Point(540, 664)
        Me.lblTextureSize_Y.Name = "lblTextureSize_Y"
        Me.lblTextureSize_Y.Size = New System.Drawing.Size(14, 13)
        Me.lblTextureSize_Y.TabIndex = 252
        Me.lblTextureSize_Y.Text = "&Y"
        '
        'lblTextureSize
        '
        Me.lblTextureSize.AutoSize = True
        Me.lblTextureSize.Location = New System.Drawing.Point(357, 665)
        Me.lblTextureSize.Name = "lblTextureSize"
        Me.lblTextureSize.Size = New System.Drawing.Size(126, 13)
        Me.lblTextureSize.TabIndex = 253
        Me.lblTextureSize.Text = "Main Texture Size (Ft):  X"
        '
        'cbLineType
        '
        Me.cbLineType.FormattingEnabled = True
        Me.cbLineType.Location = New System.Drawing.Point(596, 24)
        Me.cbLineType.Name = "cbLineType"
        Me.cbLineType.Size = New System.Drawing.Size(149, 21)
        Me.cbLineType.TabIndex = 4
        '
        'lblLineType
        '
        Me.lblLineType.AutoSize = True
        Me.lblLineType.Location = New System.Drawing.Point(620, 8)
        Me.lblLineType.Name = "lblLineType"
        Me.lblLineType.Size = New System.Drawing.Size(92, 13)
        Me.lblLineType.TabIndex = 255
        Me.lblLineType.Text = "Line Pattern/Style"
        '
        'btnDefaultLayer
        '
        Me.btnDefaultLayer.Location = New System.Drawing.Point(58, 24)
        Me.btnDefaultLayer.Name = "btnDefaultLayer"
        Me.btnDefaultLayer.Size = New System.Drawing.Size(80, 24)
        Me.btnDefaultLayer.TabIndex = 257
        Me.btnDefaultLayer.Text = "Make Default"
        Me.btnDefaultLayer.UseVisualStyleBackColor = True
        '
        'lblGroup
        '
        Me.lblGroup.AutoSize = True
        Me.lblGroup.Location = New System.Drawing.Point(147, 9)
        Me.lblGroup.Name = "lblGroup"
        Me.lblGroup.Size = New System.Drawing.Size(76, 13)
        Me.lblGroup.TabIndex = 260
        Me.lblGroup.Text = "&Group Number"
        '
        'tbGroup
        '
        Me.tbGroup.Location = New System.Drawing.Point(229, 6)
        Me.tbGroup.Name = "tbGroup"
        Me.tbGroup.Size = New System.Drawing.Size(43, 20)
        Me.tbGroup.TabIndex = 259
        '
        'cbMaterial
        '
        Me.cbMaterial.FormattingEnabled = True
        Me.cbMaterial.Location = New System.Drawing.Point(286, 23)
        Me.cbMaterial.Name = "cbMaterial"
        Me.cbMaterial.Size = New System.Drawing.Size(149, 21)
        Me.cbMaterial.TabIndex = 261
        '
        'lblMaterial
        '
        Me.lblMaterial.AutoSize = True
        Me.lblMaterial.Location = New System.Drawing.Point(320, 8)
        Me.lblMaterial.Name = "lblMaterial"
        Me.lblMaterial.Size = New System.Drawing.Size(136, 13)
        Me.lblMaterial.TabIndex = 262
        Me.lblMaterial.Text = "Material (for FSX/P3D only)"
        '
        'chkTile
        '
        Me.chkTile.AutoSize = True
        Me.chkTile.Location = New System.Drawing.Point(507, 699)
        Me.chkTile.Name = "chkTile"
        Me.chkTile.Size = New System.Drawing.Size(43, 17)
        Me.chkTile.TabIndex = 263
        Me.chkTile.Text = "Tile"
        Me.chkTile.UseVisualStyleBackColor = True
        '
        'btnSelectAll
        '
        Me.btnSelectAll.Location = New System.Drawing.Point(838, 71)
        Me.btnSelectAll.Name = "btnSelectAll"
        Me.btnSelectAll.Size = New System.Drawing.Size(48, 41)
        Me.btnSelectAll.TabIndex = 264
        Me.btnSelectAll.Text = "Select" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "All"
        Me.btnSelectAll.UseVisualStyleBackColor = True
        '
        'GPEditor
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1014, 738)
        Me.Controls.Add(Me.btnSelectAll)
        Me.Controls.Add(Me.chkTile)
        Me.Controls.Add(Me.cbMaterial)
        Me.Controls.Add(Me.lblMaterial)
        Me.Controls.Add(Me.tbTextureSize_Y)
        Me.Controls.Add(Me.lblGroup)
        Me.Controls.Add(Me.lblTextureSize_Y)
        Me.Controls.Add(Me.tbGroup)
        Me.Controls.Add(Me.tbTextureSize_X)
        Me.Controls.Add(Me.lblTextureSize)
        Me.Controls.Add(Me.btnDefaultLayer)
        Me.Controls.Add(Me.cbLineType)
        Me.Controls.Add(Me.lblLineType)
        Me.Controls.Add(Me.gbDrag)
        Me.Controls.Add(Me.gbResize)
        Me.Controls.Add(Me.gbRotate)
        Me.Controls.Add(Me.gbFlip)
        Me.Controls.Add(Me.gbColor)
        Me.Controls.Add(Me.gbZoom)
        Me.Controls.Add(Me.lblTexture_Back)
        Me.Controls.Add(Me.pbData)
        Me.Controls.Add(Me.lblLayer)
        Me.Controls.Add(Me.tbLayer)
        Me.Controls.Add(Me.tbLineWidth)
        Me.Controls.Add(Me.lblLineWidth)
        Me.Controls.Add(Me.lblBackWidth)
        Me.Controls.Add(Me.tbBackWidth)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.cbTexture_Back)
        Me.Controls.Add(Me.btnReset)
        Me.Controls.Add(Me.gbDim)
        Me.Controls.Add(Me.gbUV)
        Me.Controls.Add(Me.btnUndo)
        Me.Controls.Add(Me.cbTexture_Main)
        Me.Controls.Add(Me.lblTexture_Main)
        Me.Controls.Add(Me.btnSave)
        Me.Name = "GPEditor"
        Me.Text = "Texture Editor"
        Me.gbUV.ResumeLayout(False)
        Me.gbUV.PerformLayout()
        Me.gbDim.ResumeLayout(False)
        Me.gbDim.PerformLayout()
        CType(Me.pbData, System.ComponentModel.ISupportInitialize).EndInit()
        Me.gbZoom.ResumeLayout(False)
        Me.gbColor.ResumeLayout(False)
        Me.gbFlip.ResumeLayout(False)
        Me.gbRotate.ResumeLayout(False)
        Me.gbResize.ResumeLayout(False)
        Me.gbDrag.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents btnSave As System.Windows.Forms.Button
End Class
