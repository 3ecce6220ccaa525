''' <summary>
''' The small dialogs the part calls: a progress bar, a list message box and the material editor.
''' </summary>
Module ProgressBar
    ''' <summary>
    ''' Holds the one open progress window, or Nothing when none is shown. CloseProgressBar_1 clears
    ''' it.
    ''' </summary>
    Private frmProgress As Form = Nothing

    ''' <summary>
    ''' Shows a small non-modal window with a progress bar until CloseProgressBar_1.
    ''' </summary>
    Friend Sub NewProgressBar_1(ByVal nMax As Integer, ByVal sTitle As String, ByVal sCaller As String, ByVal style As ProgressBarStyle, ByVal bTopMost As Boolean)
        ' Closing any earlier window first means a second call replaces that window rather than
        ' leaving two on screen.
        CloseProgressBar_1()
        frmProgress = New Form With {.Text = sTitle, .Size = New Size(300, 80), .FormBorderStyle = FormBorderStyle.FixedToolWindow,
                                     .StartPosition = FormStartPosition.CenterScreen, .TopMost = bTopMost, .ShowInTaskbar = False}
        ' The full name is needed because this module is itself called ProgressBar. An nMax of 0
        ' or less becomes 1, so -5 gives a range of 0 to 1.
        frmProgress.Controls.Add(New System.Windows.Forms.ProgressBar With {.Dock = DockStyle.Fill, .Maximum = Math.Max(nMax, 1), .Style = style})
        frmProgress.Show()
        ' The window is shown from the UI thread, so DoEvents lets it paint before the caller's
        ' work continues.
        Application.DoEvents()
    End Sub

    Friend Sub CloseProgressBar_1()
        If frmProgress IsNot Nothing Then
            frmProgress.Close()
            frmProgress.Dispose()
            ' Resetting to Nothing makes any later call do nothing.
            frmProgress = Nothing
        End If
    End Sub
End Module

Module MsgBox_List
    Friend Sub Open(ByVal list As List(Of String), ByVal sTitle As String, ByVal sHeader As String)
        ' A form shown with ShowDialog is not disposed when it closes, so Using disposes it once
        ' the dialog returns.
        Using frm As Form = MakeForm(list, sTitle, sHeader)
            frm.ShowDialog()
        End Using
    End Sub

    Friend Sub Open_NonModal(ByVal list As List(Of String), ByVal sTitle As String, ByVal sHeader As String)
        ' The form is not kept anywhere. Closing a non-modal form disposes it.
        MakeForm(list, sTitle, sHeader).Show()
    End Sub

    ''' <summary>
    ''' The header text, the list below it and an OK button. The list is copied, so the caller
    ''' may clear it.
    ''' </summary>
    Private Function MakeForm(ByVal list As List(Of String), ByVal sTitle As String, ByVal sHeader As String) As Form
        Dim frm As New Form With {.Text = sTitle, .Size = New Size(480, 320), .StartPosition = FormStartPosition.CenterScreen}
        Dim lb As New ListBox With {.Dock = DockStyle.Fill}
        Dim btnOK As New Button With {.Text = "OK", .Dock = DockStyle.Bottom, .DialogResult = DialogResult.OK}
        lb.Items.AddRange(list.ToArray)
        ' The Fill list is added before the Top label and the Bottom button. It is therefore
        ' docked last and takes only the space between them.
        frm.Controls.Add(lb)
        frm.Controls.Add(New Label With {.Text = sHeader, .Dock = DockStyle.Top, .Height = 60})
        frm.Controls.Add(btnOK)
        frm.AcceptButton = btnOK
        ' In the modal case the button's DialogResult already closes the form. This handler is
        ' what closes the non-modal one.
        AddHandler btnOK.Click, Sub() frm.Close()
        Return frm
    End Function
End Module

''' <summary>
''' Edits the materials offered in the GP editor: "Material=name|#rrggbb" lines of SYRITIA-GP.ini.
''' </summary>
Friend Class MaterialEditor
    Inherits Form

    Friend WithEvents lbMaterial As New ListBox With {.Name = "lbMaterial", .Location = New Point(8, 8), .Size = New Size(200, 160)}
    Friend WithEvents tbName As New TextBox With {.Name = "tbName", .Location = New Point(216, 8), .Width = 120}
    Friend WithEvents btnAdd As New Button With {.Name = "btnAdd", .Text = "Add", .Location = New Point(216, 40)}
    Friend WithEvents btnDelete As New Button With {.Name = "btnDelete", .Text = "Delete", .Location = New Point(216, 72)}
    Friend WithEvents btnSave As New Button With {.Name = "btnSave", .Text = "Save", .Location = New Point(216, 112)}
    Friend WithEvents btnCancel As New Button With {.Name = "btnCancel", .Text = "Cancel", .Location = New Point(216, 144), .DialogResult = DialogResult.Cancel}

    Friend Shared Sub Open()
        Using frm As New MaterialEditor
            frm.ShowDialog()
        End Using
    End Sub

    Private Sub MaterialEditor_Load(sender As Object, e As EventArgs) Handles Me.Load
        Text = "SYRITIA-GP Material Editor"
        ClientSize = New Size(344, 176)
        Controls.AddRange(New Control() {lbMaterial, tbName, btnAdd, btnDelete, btnSave, btnCancel})
        CancelButton = btnCancel
        GetMaterials(Nothing)
        For Each m As Material In listMaterial
            ' Default is never listed, so the Save button writes no Material line for it.
            If m.Name <> "Default" Then lbMaterial.Items.Add(m.Name & "|" & ColorTranslator.ToHtml(m.Color))
        Next
    End Sub

    Private Sub btnAdd_Click(sender As Object, e As EventArgs) Handles btnAdd.Click
        ' A name may carry its colour as "name|#rrggbb"; white is the default.
        If tbName.Text.Trim <> "" And Not tbName.Text.Contains("=") Then
            lbMaterial.Items.Add(If(tbName.Text.Contains("|"), tbName.Text.Trim, tbName.Text.Trim & "|#FFFFFF"))
            tbName.Text = ""
        End If
    End Sub

    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        ' With nothing selected, SelectedIndex is -1 and nothing is removed.
        If lbMaterial.SelectedIndex >= 0 Then lbMaterial.Items.RemoveAt(lbMaterial.SelectedIndex)
    End Sub

    Private Sub btnSave_Click(sender As Object, e As EventArgs) Handles btnSave.Click
        Dim sLine As New List(Of String)
        ReadTextFile_List(Application.StartupPath & "\SYRITIA-GP.ini", sLine)
        ' Every existing Material line is dropped, whatever its case, and the list is written back
        ' in list order. Deleted entries therefore vanish, and all other ini lines keep their
        ' place.
        sLine.RemoveAll(Function(s) s.StartsWith("Material=", StringComparison.OrdinalIgnoreCase))
        For Each s As String In lbMaterial.Items
            sLine.Add("Material=" & s)
        Next
        WriteTextFile_List(Application.StartupPath & "\SYRITIA-GP.ini", sLine)
        ' Cancel closes through its DialogResult without writing. Only this path saves.
        Close()
    End Sub
End Class
