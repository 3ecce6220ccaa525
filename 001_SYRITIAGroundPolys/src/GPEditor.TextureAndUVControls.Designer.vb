Partial Class GPEditor
    Inherits System.Windows.Forms.Form

    Friend WithEvents lblTexture_Main As System.Windows.Forms.Label
    Friend WithEvents tb_U As System.Windows.Forms.TextBox
    Friend WithEvents lbl_U As System.Windows.Forms.Label
    Friend WithEvents tb_V As System.Windows.Forms.TextBox
    Friend WithEvents lbl_V As System.Windows.Forms.Label
    Friend WithEvents cbTexture_Main As System.Windows.Forms.ComboBox
    Friend WithEvents btnUndo As System.Windows.Forms.Button
    Friend WithEvents gbUV As System.Windows.Forms.GroupBox
    Friend WithEvents rbUV_Decimal As System.Windows.Forms.RadioButton
    Friend WithEvents rbUV_Pixels As System.Windows.Forms.RadioButton
    Friend WithEvents gbDim As System.Windows.Forms.GroupBox
    Friend WithEvents rbM As System.Windows.Forms.RadioButton
    Friend WithEvents rbFt As System.Windows.Forms.RadioButton
    Friend WithEvents lblLineWidth As System.Windows.Forms.Label
    Friend WithEvents tbLineWidth As System.Windows.Forms.TextBox
    Friend WithEvents btnReset As System.Windows.Forms.Button
    Friend WithEvents tbLayer As System.Windows.Forms.TextBox
    Friend WithEvents lblLayer As System.Windows.Forms.Label
    Friend WithEvents tbBackWidth As System.Windows.Forms.TextBox
    Friend WithEvents lblBackWidth As System.Windows.Forms.Label
    Friend WithEvents cbTexture_Back As System.Windows.Forms.ComboBox
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents btnColor_Vertices_Sel As System.Windows.Forms.Button
    Friend WithEvents btnRotate_Freehand As System.Windows.Forms.Button
    Friend WithEvents btnRotate_90CW As System.Windows.Forms.Button
    Friend WithEvents btnRotate_90CCW As System.Windows.Forms.Button
    Friend WithEvents btnRotate_180 As System.Windows.Forms.Button
    Friend WithEvents btnFlip_H As System.Windows.Forms.Button
    Friend WithEvents btnFlip_V As System.Windows.Forms.Button
    Friend WithEvents btnColor_Lines As System.Windows.Forms.Button
    Friend WithEvents btnDrag_H As System.Windows.Forms.Button
    Friend WithEvents btnDrag_V As System.Windows.Forms.Button
    Friend WithEvents btnResize As System.Windows.Forms.Button
    Friend WithEvents btnResize_H As System.Windows.Forms.Button
    Friend WithEvents btnResize_V As System.Windows.Forms.Button
    Friend WithEvents btnColor_Vertices_Unsel As System.Windows.Forms.Button
    Friend WithEvents btnDrag As System.Windows.Forms.Button
    Friend WithEvents btnZoomOut As System.Windows.Forms.Button
    Friend WithEvents btnZoomIn As System.Windows.Forms.Button
    Friend WithEvents pbData As System.Windows.Forms.PictureBox
End Class
