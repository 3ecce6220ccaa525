Option Strict On
Option Explicit On
Option Infer Off

Imports System.Math
Imports System.Drawing.Drawing2D
Imports ASToFra.Coordinates
Imports Common

Partial Friend Class GPEditor
    Inherits System.Windows.Forms.Form

#Region "Class variables"

    ' top left corner of vertices

    'Required by the Windows Form Designer

#End Region
#Region "Scrollbar functions"

    '================================================================================================================================
    Private Sub CalcScrollBars()
        '================================================================================================================================

        If gpObj Is Nothing Then Exit Sub

        ' The user interface object in SYRITIA for a ground poly has the scroll bar settings in
        ' units of "pixels" [sic].  These "pixels" are actually the coordinates in n_m.  They correspond
        ' directly to the scroll bar settings.  The "value" of a horizontal scroll bar in SYRITIA of say 200
        ' indicates that the left edge of the visible part of the GP (and possibly any BG image) is
        ' 200 n_m to the RIGHT of the left edge of the GP. In the GP editor, the scroll bar value of 200
        ' indicates that 200 n_m of the image is HIDDEN to the LEFT.

        Try ' In case we get an overflow exception
            ' Extremes start at the opposite limits so the first vertex replaces both bounds on
            ' each axis.
            Dim maxX As Integer = Integer.MinValue      ' Work out the bounds of the poly
            Dim minX As Integer = Integer.MaxValue
            Dim maxY As Integer = Integer.MinValue
            Dim minY As Integer = Integer.MaxValue

            For Each poly As Poly In gpObj.Poly
                For Each v As Vertex In poly.Vertex
                    ' CInt raises OverflowException for a coordinate outside the Integer range.
                    ' The Catch below turns that into closing the editor, so keep the conversion
                    ' even though the values are already compared as numbers.
                    maxX = Max(CInt(v.X), maxX)          ' Need CInt() to catch overflow
                    minX = Min(CInt(v.X), minX)
                    maxY = Max(CInt(v.Y), maxY)
                    minY = Min(CInt(v.Y), minY)
                Next
            Next

            ' The texture is merged only while one is selected. It spans down from ptTexture.Y, so
            ' its top sets maxY and its bottom (Y minus height) sets minY.
            If cbTexture_Main.SelectedIndex >= 0 Then            ' If texture selected as main img
                maxX = Max(maxX, CInt(ptTexture.X + sizeTextureImage_P.Width))
                minX = Min(minX, CInt(ptTexture.X))
                maxY = Max(maxY, CInt(ptTexture.Y))
                minY = Min(minY, CInt(ptTexture.Y - sizeTextureImage_P.Height))
            End If

            If pbData.Width > 10 And pbData.Height > 10 And
             (maxX <> 0 Or minX <> 0 Or maxY <> 0 Or minY <> 0) Then

                ' First, figure out which of the scroll bars are showing (border bit on next lines)
                ' If a scroll bar needs to be shown, then it obscures part of the picture box
                ' Then, see if the other scroll bar now needs to be shown

                Dim nHidePbW As Integer = pbData.Width               ' hide part pbH obscures
                Dim nHidePbH As Integer = pbData.Height              ' hide part pbW obscures

                ' Each bar obscures part of the other direction. So the H bar is tested against
                ' the full width, the V bar against the height left after any H bar, and the H bar
                ' again against the width left after any V bar.
                sb_H.Visible = (minX - BDR < 0) Or (maxX + BDR > nHidePbW)
                If sb_H.Visible Then nHidePbH -= sb_H.Height

                sb_V.Visible = (minY - BDR < 0) Or (maxY + BDR > nHidePbH)
                If sb_V.Visible Then nHidePbW -= sb_V.Width

                sb_H.Visible = (minX - BDR < 0) Or (maxX + BDR > nHidePbW)

                If sb_H.Visible AndAlso nHidePbW > 0 Then
                    ' One large step moves half the visible width, for example 600 units visible
                    ' gives a LargeChange of 300.
                    sb_H.LargeChange = nHidePbW \ 2
                    sb_H.SmallChange = 1
                    ' Minimum is never above 0, so the origin stays reachable and the BDR border
                    ' can be scrolled into view to the left.
                    sb_H.Minimum = Min(minX - BDR, 0)
                    sb_H.Maximum = Max(maxX + BDR, nHidePbW) - sb_H.LargeChange
                    sb_H.Value = Max(Min((maxX + BDR) \ (sb_H.Maximum - sb_H.Minimum), sb_H.Maximum), sb_H.Minimum)
                End If

                If sb_V.Visible AndAlso nHidePbH > 0 Then
                    sb_V.LargeChange = nHidePbH \ 2
                    sb_V.SmallChange = 1
                    sb_V.Minimum = Min(minY - BDR, 0)
                    sb_V.Maximum = Max(maxY + BDR, nHidePbH) - sb_V.LargeChange
                    sb_V.Value = Max(Min((maxY + BDR) \ (sb_V.Maximum - sb_V.Minimum), sb_V.Maximum), sb_V.Minimum)
                End If


            End If

        Catch ex As OverflowException
            ' This should NEVER happen!!!
            MsgBox("This situation SHOULD never occur.  If it does, please send us the log " &
                   "(see section 8.11 of the English User Manual). As well, please send an " &
                   "e-mail to support@gp-editor.example giving as much detail as possible regarding the " &
                   "situation, including what ground poly was selected in SYRITIA, what you were " &
                   "attempting to do in the GP Editor when this error occurred, what you " &
                   "had just done previously and any other information you think might be " &
                   "helpful.  The GP editor will now close.")
            ' These problems are usually triggered when the GP as a whole has vertices
            ' that are very far apart.  As there is no obvious solution, we simply
            ' refuse the user access to the GP in the GP editor.
            Close()
        End Try

    End Sub

    '================================================================================================================================
    Private Sub sbScroll(sender As Object, se As System.Windows.Forms.ScrollEventArgs) Handles sb_H.Scroll, sb_V.Scroll
        '================================================================================================================================

        DoScroll(se.NewValue - se.OldValue, sender Is sb_H)

    End Sub

    '================================================================================================================================
    Private Sub DoScroll(nChange As Integer, bSB_H As Boolean)
        '================================================================================================================================

        If nChange = 0 Then Return              ' No change required

        ' Content moves opposite to the scroll change: scrolling from 200 to 250 shifts every
        ' vertex 50 units left, hiding 50 more on that side.
        For Each poly As Poly In gpObj.Poly

            If nChange <> 0 Then
                If bSB_H Then
                    For Each v As Vertex In poly.Vertex
                        v.X -= nChange
                    Next
                Else
                    For Each v As Vertex In poly.Vertex
                        v.Y -= nChange
                    Next
                End If
            End If

        Next poly

        ' The texture is shifted by the same amount so it stays aligned with the vertices.
        If bSB_H Then
            ptTexture.X -= nChange
        Else
            ptTexture.Y -= nChange
        End If

        ' This runs only after both vertices and texture have their new positions.
        NewBG()

    End Sub

#End Region

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes the base form dispose even if disposing the components throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
