''' <summary>
''' Every field is a Double, Boolean or String, so a member-wise copy leaves no shared mutable state
''' between copies.
''' </summary>
Friend Class fbStyle
    Implements ICloneable

    Friend nLength_Nom As Double = 3.0480099999999997 'Standard post length, default=10ft
    Friend nHeight_Nom As Double = 0 'Standard fb height (not including post height)
    Friend nHeight_Main As Double = 0.0 'Main fb height (not including post height)
    Friend nHeight_Upper As Double = 0.0 'Upper fb height (not including post height)
    Friend nDist_Main As Double = 0.0 'main fascia depth
    Friend nDist_Upper As Double = 0.0 'upper fascia depth
    Friend nWidth_Main_Bot As Double = 0.0 'main width at bottom
    Friend nWidth_Main_Top As Double = 0.0 'Main width at top
    Friend nWidth_Upper_Bot As Double = 0.0 'UpperWidth at bottom
    Friend nWidth_Upper_Top As Double = 0.0 'Upper width at top, default=0
    Friend nTexture_Upper_Left As Double = -1 'left texture coordinate upper fb, was -1
    Friend nTexture_Upper_Right As Double = -1 'right texture coordinate upper fb, was -1
    Friend nTexture_Main_Left As Double = -1 'left texture coordinate main fb, was -1
    Friend nTexture_Main_Right As Double = -1 'right texture coordinate main fb, was -1
    Friend nTexture_Upper_Top As Double = -1 'top texture coordinate upper fb,
    Friend nTexture_Upper_Bottom As Double = -1 'bottom texture coordinate upper fb, 
    Friend nTexture_Main_Top As Double = -1 'top texture coordinate main fb, 
    Friend nTexture_Main_Bottom As Double = -1 'bottom texture coordinate main fb, 
    ''' <summary>
    ''' With no initializer this starts at 0, unlike the texture coordinates, which start at -1.
    ''' </summary>
    Friend nPost_Width As Double 'Post Width
    Friend bPost_Left As Boolean = False 'Left of Shape?
    Friend bToTopAtLOD As Boolean = False
    Friend bVTop As Boolean = False
    Friend sTexture_Main As String = "" 'name of main texture
    Friend sTexture_Upper As String = "" 'name of upper texture
    Friend bShadow_Main As Boolean = True 'main fascia shadow
    Friend bShadow_Upper As Boolean = True 'upper fascia shadow
    Friend nSpecular_Main As Double = 50 'main fascia specular value
    Friend nSpecular_Upper As Double = 50 'upper fascia specular value

    ''' <summary>
    ''' Returns a shallow copy, which is a full copy here because strings are immutable. A
    ''' reference-type field added later would be shared between copies.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
        Return Me.MemberwiseClone
    End Function
    Public Overrides Function Equals(ByVal obj As Object) As Boolean 'compare two of these for value equality
        ' The exact type must match, so an instance of a derived class never equals a plain
        ' fbStyle.
        If obj Is Nothing OrElse Not MyBase.GetType.Equals(obj.GetType) Then Return False

        Dim fbOther As fbStyle = CType(obj, fbStyle)

        ' Every field must appear in this list. A field left out is ignored, and styles differing
        ' only in it compare equal. Doubles are compared exactly, and VB string comparison treats
        ' Nothing and "" as equal.
        If _
            (nLength_Nom <> fbOther.nLength_Nom) OrElse (nHeight_Nom <> fbOther.nHeight_Nom) OrElse _
            (nHeight_Main <> fbOther.nHeight_Main) OrElse (nHeight_Upper <> fbOther.nHeight_Upper) OrElse _
            (nDist_Main <> fbOther.nDist_Main) OrElse (nDist_Upper <> fbOther.nDist_Upper) OrElse _
            (nWidth_Main_Bot <> fbOther.nWidth_Main_Bot) OrElse (nWidth_Main_Top <> fbOther.nWidth_Main_Top) OrElse _
            (nWidth_Upper_Bot <> fbOther.nWidth_Upper_Bot) OrElse (nWidth_Upper_Top <> fbOther.nWidth_Upper_Top) OrElse _
            (nTexture_Upper_Left <> fbOther.nTexture_Upper_Left) OrElse (nTexture_Upper_Right <> fbOther.nTexture_Upper_Right) OrElse _
            (nTexture_Main_Left <> fbOther.nTexture_Main_Left) OrElse (nTexture_Main_Right <> fbOther.nTexture_Main_Right) OrElse _
            (nTexture_Upper_Top <> fbOther.nTexture_Upper_Top) OrElse (nTexture_Upper_Bottom <> fbOther.nTexture_Upper_Bottom) OrElse _
            (nTexture_Main_Top <> fbOther.nTexture_Main_Top) OrElse (nTexture_Main_Bottom <> fbOther.nTexture_Main_Bottom) OrElse _
            (nPost_Width <> fbOther.nPost_Width) OrElse (bPost_Left <> fbOther.bPost_Left) OrElse _
            (bToTopAtLOD <> fbOther.bToTopAtLOD) OrElse (bVTop <> fbOther.bVTop) OrElse _
            (sTexture_Main <> fbOther.sTexture_Main) OrElse (sTexture_Upper <> fbOther.sTexture_Upper) OrElse _
            (bShadow_Main <> fbOther.bShadow_Main) OrElse (bShadow_Upper <> fbOther.bShadow_Upper) OrElse _
            (nSpecular_Main <> fbOther.nSpecular_Main) OrElse (nSpecular_Upper <> fbOther.nSpecular_Upper) Then
            Return False
        Else
            Return True
        End If
    End Function
End Class
