''' <summary>
''' Shows a message in a non-modal form that opens after a short delay and closes itself after a set
''' time. MsgBox_NonModal stores the text and close duration in shared fields, then starts a delay
''' timer. When that timer ticks, OpenBox creates the form and starts a second timer that later
''' calls CloseMsgBox. The form's Load handler reads the stored text, so at most one box is shown or
''' pending at a time.
''' </summary>
Public Class MessageBox_NonModal

    Private Shared frmMessageBox As MessageBox_NonModal = Nothing
    Friend Const CONFIRM_MSG_DURATION As Integer = 2000
    Private Shared tmrMessageBox As Timer = New Timer

    Private Shared sMBMessage As String = ""
    Private Shared nMBCloseAfter As Integer = -1
    Private Shared tmrMB As Timer

    'For Non Modal MessageBox
    Friend Shared Sub MsgBox_NonModal(ByVal sMsg As String, ByVal nDelay As Integer, ByVal nClose As Integer)
        ' Closing first cancels any pending delay timer and any open box, so a new message
        ' replaces the previous one.
        CloseMsgBox()
        sMBMessage = sMsg
        If nClose > 0 Then
            nMBCloseAfter = nClose
        Else
            nMBCloseAfter = CONFIRM_MSG_DURATION
        End If
        ' A zero delay becomes 10 ms, so the box still opens through the timer tick.
        If nDelay = 0 Then nDelay = 10
        If tmrMB Is Nothing Then
            tmrMB = New Timer
            AddHandler tmrMB.Tick, AddressOf OpenMsgBox_NonModal
        Else
            tmrMB.Stop()
        End If
        tmrMB.Interval = nDelay
        tmrMB.Start()
    End Sub

    Friend Shared Function IsMsgBoxOpen() As Boolean
        Return frmMessageBox IsNot Nothing
    End Function

    Private Shared Sub OpenMsgBox_NonModal(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The delay timer fires only once: it is disposed and cleared here, so the next call
        ' creates a fresh one.
        tmrMB.Stop()
        tmrMB.Dispose()
        tmrMB = Nothing
        OpenBox(sMBMessage, nMBCloseAfter)
    End Sub

    Public Shared Sub CloseMsgBox()
        If tmrMB IsNot Nothing Then
            tmrMB.Stop()
            tmrMB.Dispose()
            tmrMB = Nothing
        End If
        If tmrMessageBox IsNot Nothing Then tmrMessageBox.Stop()
        CloseBox()
    End Sub

    Private Shared Sub OpenBox(ByVal sMsg As String, ByVal nCloseAfter As Integer)
        If frmMessageBox IsNot Nothing Then CloseBox()
        frmMessageBox = New MessageBox_NonModal
        If nCloseAfter > 0 Then
            ' Removing the handler before adding it keeps exactly one Tick handler on the shared
            ' timer across repeated opens.
            RemoveHandler tmrMessageBox.Tick, AddressOf CloseMessageBox
            AddHandler tmrMessageBox.Tick, AddressOf CloseMessageBox
            tmrMessageBox.Interval = nCloseAfter
            tmrMessageBox.Start()
        End If
        frmMessageBox.Show()

    End Sub

    Private Shared Sub CloseMessageBox(ByVal sender As Object, ByVal e As System.EventArgs)
        CloseMsgBox()
    End Sub

    Private Shared Sub CloseBox()
        If frmMessageBox IsNot Nothing Then
            frmMessageBox.Close()
            frmMessageBox = Nothing
        End If
    End Sub


    Private Sub MessageBox_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Me.Text = "SYRITIA-GP Ground Poly Editor"
        lblMsg.Text = sMBMessage

        Dim sizMax As Size = Me.ClientSize
        sizMax.Width = sizMax.Width - 50
        sizMax.Height = sizMax.Height - 50

        ' The label keeps a 25 px margin on each side; for example, a 300x200 client area allows a
        ' label of at most 250x150, which is then centred.
        lblMsg.MaximumSize = sizMax
        lblMsg.Location = New Point((Me.ClientSize.Width - lblMsg.Size.Width) \ 2, (Me.ClientSize.Height - lblMsg.Size.Height) \ 2)
    End Sub

End Class
