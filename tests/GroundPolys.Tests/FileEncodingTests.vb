Imports System.IO
Imports Xunit

Partial Public Class GroundPolysTests
    ''' <summary>
    ''' The texture editor saves Texture_Def.txt in the encoding it finds: saved twice, it stays UTF-8.
    ''' </summary>
    <Fact>
    Public Sub TextureEdit_SavedTwice_StaysUtf8()
        For i As Integer = 1 To 2
            Assert.Equal({"GP_TextureEdit_End"}, Run("SYRITIA-GP (Version 2.2.23) Texture Editor:cbTexture=LINES,cbStyle=Centre,tbStart=4,btnGo,btnCancel", "texture"))
            Dim bytes As Byte() = File.ReadAllBytes(Path.Combine(sDir, "Texture_Def.txt"))
            Assert.DoesNotContain(CByte(0), bytes)
            Assert.Contains(System.Text.Encoding.UTF8.GetString(bytes).Split({vbCrLf, vbLf}, StringSplitOptions.None), Function(s) s.StartsWith("LINES|"))
        Next
    End Sub
End Class
