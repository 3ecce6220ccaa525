Imports System.Collections
Imports System.Windows.Forms
Imports SYRITIA_GroundPolys

''' <summary>
''' Runs one job of the part the way the editor calls it and prints each event it raises:
''' Driver job [arguments]. The dialogs are worked from a timer that clicks their buttons.
''' </summary>
Public Module Driver
    Private WithEvents gp As New SYRITIA_GroundPolys.SYRITIA_GroundPolys
    Private steps As New Queue(Of Func(Of Boolean))
    Private Const BF = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Static
    Private WithEvents tmr As New Timer With {.Interval = 200}

    Public Function Main(args() As String) As Integer
        Dim sData As String() = args.Skip(1).ToArray
        tmr.Start()
        Clicks(Environment.GetEnvironmentVariable("GP_CLICKS"))
        Select Case args(0)
            Case "edit"         'ID, type, layer, vertex count, "lat|lon" each [, the object's data]
                gp.GP_Create(New DataObject(sData))
            Case "compile"      'output .bgl, reference, version, compiler folder, objects
                gp.GP_Compile(New DataObject(sData))
            Case "import"       'the .asm file
                gp.GP_Import(New DataObject(sData))
            Case "texture"
                gp.GP_TextureEdit()
            Case "material"
                gp.GP_MaterialEdit()
        End Select
        Return 0
    End Function

    ''' <summary>
    ''' GP_CLICKS "form:control=text,control,...,form:...": in the open form whose caption starts
    ''' with form, set a control's text (then leave it, so its LostFocus check runs) or click it.
    ''' </summary>
    Private Sub Clicks(ByVal s As String)
        Dim sForm As String = ""
        For Each sStep As String In If(s, "").Split({","c}, StringSplitOptions.RemoveEmptyEntries)
            If sStep.Contains(":") Then sForm = sStep.Split(":"c)(0) : sStep = sStep.Split(":"c)(1)
            Dim f() As String = sStep.Split("="c), sIn As String = sForm
            steps.Enqueue(Function()
                              Dim frm As Form = Application.OpenForms.Cast(Of Form).LastOrDefault(Function(x) x.Text.StartsWith(sIn) And x.Visible)
                              If frm Is Nothing Then Return False
                              Dim c As Control = frm.Controls.Find(f(0).Split("@"c)(0), True)(0)
                              If f(0).EndsWith("@right") Then
                                  frm.BeginInvoke(New Action(Sub() GetType(Control).GetMethod("OnMouseDown", BF).Invoke(c, {New MouseEventArgs(MouseButtons.Right, 1, 1, 1, 0)})))
                              ElseIf f(0).Contains("@") Then
                                  Drag(frm, c, f(0).Split("@"c)(1).Split(";"c).Select(Function(x) CInt(x)).ToArray)
                              ElseIf f.Length > 1 Then
                                  c.Focus() : c.Text = f(1)
                                  If TypeOf c Is ComboBox Then CType(c, ComboBox).SelectedIndex = CType(c, ComboBox).FindStringExact(f(1))
                                  frm.SelectNextControl(c, True, True, True, True)
                              Else
                                  frm.BeginInvoke(New Action(AddressOf CType(c, Button).PerformClick))
                              End If
                              Return True
                          End Function)
        Next
    End Sub

    ''' <summary>
    ''' "pbData@v;dx;dy": presses the left button on vertex v of the first poly, moves by dx, dy
    ''' and releases, as a mouse drag would.
    ''' </summary>
    Private Sub Drag(ByVal frm As Form, ByVal c As Control, ByVal a() As Integer)
        Dim gpObj As Object = frm.GetType.GetField("gpObj", BF).GetValue(Nothing)
        Dim poly As Object = CType(gpObj.GetType.GetField("Poly", BF).GetValue(gpObj), IList)(0)
        Dim v As Object = CType(poly.GetType.GetField("Vertex", BF).GetValue(poly), IList)(a(0))
        Dim x As Integer = CInt(v.GetType.GetField("X", BF).GetValue(v)), y As Integer = CInt(v.GetType.GetField("Y", BF).GetValue(v))
        Dim Raise = Sub(sName As String, dx As Integer, dy As Integer) GetType(Control).GetMethod(sName, BF).Invoke(c, {New MouseEventArgs(MouseButtons.Left, 1, x + dx, y + dy, 0)})
        Raise("OnMouseDown", 0, 0)
        Raise("OnMouseMove", a(1) \ 2, a(2) \ 2)
        Raise("OnMouseMove", a(1), a(2))
        Raise("OnMouseUp", a(1), a(2))
    End Sub

    Private Sub tmr_Tick(sender As Object, e As EventArgs) Handles tmr.Tick
        ' A message box or other dialog that opens on the way is answered with its default.
        For Each frm As Form In Application.OpenForms.Cast(Of Form).ToList
            If frm.Visible AndAlso frm.GetType.FullName.Contains("MessageBox") Then
                Console.WriteLine("MsgBox " & frm.Text & ": " & MessageText(frm))
                frm.Close()
            End If
        Next
        If steps.Count > 0 AndAlso steps.Peek()() Then steps.Dequeue()
    End Sub

    Private Sub gp_GP_ConfirmEdit(fConfirm As Integer, SaveData As DataObject) Handles gp.GP_ConfirmEdit
        Console.WriteLine("GP_ConfirmEdit " & fConfirm & " " & Text(SaveData))
    End Sub
    Private Sub gp_GP_ConfirmCompile(bConfirm As Boolean) Handles gp.GP_ConfirmCompile
        Console.WriteLine("GP_ConfirmCompile " & bConfirm)
    End Sub
    Private Sub gp_GP_ImportedObject(o As DataObject) Handles gp.GP_ImportedObject
        Console.WriteLine("GP_ImportedObject " & Text(o))
    End Sub
    Private Sub gp_GP_ConfirmImport(bConfirm As Boolean) Handles gp.GP_ConfirmImport
        Console.WriteLine("GP_ConfirmImport " & bConfirm)
    End Sub
    Private Sub gp_GP_TextureEdit_End() Handles gp.GP_TextureEdit_End
        Console.WriteLine("GP_TextureEdit_End")
    End Sub
    Private Sub gp_GP_MaterialEdit_End() Handles gp.GP_MaterialEdit_End
        Console.WriteLine("GP_MaterialEdit_End")
    End Sub

    Private Function MessageText(ByVal frm As Form) As String
        Dim f = frm.GetType.GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
        Return If(f Is Nothing, "", CStr(f.GetValue(frm))).Replace(vbCr, " ").Replace(vbLf, " ")
    End Function

    Private Function Text(ByVal o As DataObject) As String
        Dim a As String() = TryCast(o.GetData(GetType(String()).ToString), String())
        Return If(a Is Nothing, CStr(o.GetData(GetType(String).ToString)), String.Join(";", a))
    End Function
End Module
