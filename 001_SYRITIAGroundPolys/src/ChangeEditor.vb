Public Class ChangeEditor
  Private Shared frmChangeEditor As ChangeEditor = Nothing   'Create an instance of this form
  Private Shared nChange As Single = 0.0F                    'Entered change
  Private Shared sLabel As String                            'Label for form

  'Change as a function of delta value
  Friend Shared Function Open(ByVal sFunction As String, ByVal sUnits As String) As Single
    'Initialize variable defaults and start the Dialog
    sLabel = "Please enter amount of " & sFunction & " (" & sUnits & ")"
    ' Reset each call because the shared field keeps the last result; closing by the title bar
    ' then returns 0.
    nChange = 0.0F
    frmChangeEditor = New ChangeEditor
    ' ShowDialog blocks until Close, so nChange holds the final entry when read below.
    frmChangeEditor.ShowDialog()
    frmChangeEditor.Dispose()
    Return nChange
  End Function

  'Load the dialog form
  Private Sub Main_Panel_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Load
    'Text data
    Me.Text = "SYRITIA-GP" & " - Change Editor"
    lblChange.Text = sLabel
    ' Centre only after the new text, since AutoSize changes the label width; e.g. width 200 in
    ' 256 gives X = 28.
    lblChange.Location = New Point((Me.ClientSize.Width - lblChange.Width) \ 2, lblChange.Location.Y)
  End Sub

  'Get information
  Private Sub tbChange_Enter(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles tbChange.KeyDown
    'Handles the Enter/Return keybinding
    If e.KeyCode = Keys.Enter And tbChange.Text.Trim <> "" Then btnGo_Click(Nothing, Nothing)
  End Sub

  'Button/Enter pressed
  Private Sub btnGo_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnGo.Click
    'If blank, exit with 0 change
    If tbChange.Text.Trim = "" Then nChange = 0.0F : Me.Close() : Exit Sub

    'If data is invalid, warn and stay open
    If Single.TryParse(tbChange.Text, nChange) = False Then MsgBox("Invalid entry.  Must be a number") : Exit Sub

    'Close down when successful
    Me.Close()
  End Sub
End Class
