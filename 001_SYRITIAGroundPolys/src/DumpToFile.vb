''' <summary>
''' Form to save a ListView's contents or a supplied List(Of String) to a file or printer
''' </summary>
''' <remarks></remarks>
Public Class DumpToFile
   ''' <summary>
   ''' ListView being saved or printed; the List(Of String) overload of Open sets it to a new empty
   ''' ListView, so it is not Nothing after either Open.
   ''' </summary>
   Private Shared lv As ListView
   Private Shared list As List(Of String)
   ''' <summary>
   ''' NextDoc prepends centering spaces to sTitleBar and sTitle, so after a print they hold the
   ''' padded text; sFileName also follows edits in tbFileName.
   ''' </summary>
   Private Shared sFileName, sTitleBar, sTitle As String
   ''' <summary>
   ''' bEnd makes Append write the file (otherwise lines only accumulate in listDump); bPrint
   ''' records which button was clicked so later Add calls reuse the same mode.
   ''' </summary>
   Private Shared bEnd, bPrint As Boolean
   ''' <summary>
   ''' Page counter set to 1 by NextDoc, and the running count of rows or list lines drawn across
   ''' all pages.
   ''' </summary>
   Private Shared nPage_PrintPage, i_PrintPage As Integer
   Private Shared sHeader As String
   ''' <summary>
   ''' Created by NextDoc, which disposes any earlier set first, and used by Printer_PrintPage.
   ''' </summary>
   Private Shared font_PrintPage_Item, font_PrintPage_Header, font_PrintPage_Title As Font
   ''' <summary>
   ''' Position where the next page resumes: iStart is the next item index, iGroup the group being
   ''' printed (-1 until the first page starts it).
   ''' </summary>
   Private Shared iStart, iGroup As Integer
   Private Shared bDone As Boolean

   'if ListView "lv_" is nothing, list "list_" is considered to have a value
   Private Shared frmDump_ListView As DumpToFile = Nothing
   ''' <summary>
   ''' Shared result returned by Open and Add: FormClosing sets it, and NextDoc or Append then
   ''' overwrite it. Because it is shared, an Open call given Nothing returns whatever the previous
   ''' call left.
   ''' </summary>
   Private Shared bReturn As Boolean = False
   ''' <summary>
   ''' true to return to main procedure, then UI editing, false to end UI editing in main procedure sub or function
   ''' </summary>
   ''' <param name="lv_">ListView to print/save</param> 
   ''' <param name="sFileName_">Name of output file to save to</param>
   ''' <param name="sTitlebar_">Title (as in the report title) to put above every page; if only a whole-file title is desired, pass nothing (lv_string.empty)</param>
   ''' <param name="sTitle_">Title to put under the sTitlebar at the top of the first page or start of the file</param>
   ''' <param name="bEnd_">end UI by returning false</param>
   ''' <returns>In addition to return to main procedure, false if any error or nothing to listview or to file, true if properly written to file/printed</returns>
   ''' <remarks>Start a UI session</remarks>
   Friend Shared Function Open(ByRef lv_ As ListView, sFileName_ As String, sTitlebar_ As String, sTitle_ As String, bLandscape_ As Boolean, bEnd_ As Boolean) As Boolean
      ' With no ListView the dialog is skipped entirely.
      If lv_ Is Nothing = False Then
         sTitleBar = sTitlebar_
         sTitle = sTitle_
         lv = lv_
         list = Nothing
         bEnd = bEnd_
         sFileName = sFileName_
         ' The field is reset to Nothing at the end of every Open, so each call shows a fresh
         ' form.
         If frmDump_ListView Is Nothing Then frmDump_ListView = New DumpToFile
         frmDump_ListView.ShowDialog()
         ' ShowDialog hides the form rather than disposing it on close, so it is disposed here
         ' explicitly.
         frmDump_ListView.Dispose()
      End If
      frmDump_ListView = Nothing
      Return bReturn
   End Function
   ''' <summary>
   ''' true to return to main procedure, then UI editing, false to end UI editing in main procedure sub or function
   ''' </summary>
   ''' <param name="list_">List to print/save</param> 
   ''' <param name="sFileName_">Name of output file to save to</param>
   ''' <param name="sTitlebar_">Title (as in the report title) to put above every page; if only a whole-file title is desired, pass nothing (lv_string.empty)</param>
   ''' <param name="sTitle_">Title to put under the sTitlebar at the top of the first page or start of the file</param>
   ''' <param name="bEnd_">end UI by returning false</param>
   ''' <returns>In addition to return to main procedure, false if any error or nothing to listview or to file, true if properly written to file/printed</returns>
   ''' <remarks>Start a UI session</remarks>
   Friend Shared Function Open(ByRef list_ As List(Of String), sFileName_ As String, sTitlebar_ As String, sTitle_ As String, bLandscape_ As Boolean, bEnd_ As Boolean) As Boolean
      ' Same setup as the ListView overload, but a blank ListView stands in for lv. The column and
      ' group loops in Append therefore find nothing, NextDoc and Printer_PrintPage take their
      ' list branches, and Append writes list itself.
      If list_ Is Nothing = False Then
         sTitleBar = sTitlebar_
         sTitle = sTitle_
         list = list_
         lv = New ListView
         bEnd = bEnd_
         sFileName = sFileName_
         If frmDump_ListView Is Nothing Then frmDump_ListView = New DumpToFile
         frmDump_ListView.ShowDialog()
         frmDump_ListView.Dispose()
      End If
      frmDump_ListView = Nothing
      Return bReturn
   End Function
   Private Shared sSeparator As String = "", bNotepad As Boolean = False
   Private Shared listDump As New List(Of String), nWidth() As Integer = {}, listPrint As New List(Of String)
   ''' <summary>
   ''' listDump is cleared only here, so the Add calls after one Open keep appending to the same
   ''' output until a call with bEnd True writes it.
   ''' </summary>
   Private Sub Dump_ListView_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
      Me.Text = "SYRITIA-GP - List/Listview Print/Save to File"
      tbFileName.Text = sFileName
      ' Checking this raises rbSep_Padded_CheckedChanged, which sets the space separator and ticks
      ' the Notepad box.
      rbSep_Padded.Checked = True
      listDump.Clear()
      If sTitleBar <> "" Then listDump.Add(sTitleBar)
   End Sub
   Private Sub Me_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles MyBase.FormClosing
      ' True unless some handler cancelled the close.
      bReturn = e.Cancel = False
   End Sub
   Private Sub EnableControls()
      ' Saving needs a file name; the separator options apply only to ListView output.
      btnSave.Enabled = tbFileName.Text <> ""
      gbSeparator.Enabled = lv IsNot Nothing
   End Sub
   Private Sub tbFileName_TextChanged(sender As System.Object, e As System.EventArgs) Handles tbFileName.TextChanged
      sFileName = tbFileName.Text
   End Sub
   ''' <summary>
   ''' Runs on both check and uncheck; the Notepad box follows the padded option, and a single space
   ''' is the value PadToColumnWidth_Dump treats as measured padding.
   ''' </summary>
   Private Sub rbSep_Padded_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbSep_Padded.CheckedChanged
      chkNotepad.Checked = rbSep_Padded.Checked
      sSeparator = " "
   End Sub
   Private Sub rbSep_Comma_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbSep_Comma.CheckedChanged
      sSeparator = ","
   End Sub
   Private Sub rbSep_Tab_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles rbSep_Tab.CheckedChanged
      sSeparator = vbTab
   End Sub
   Private Sub chkNotepad_CheckedChanged(sender As System.Object, e As System.EventArgs) Handles chkNotepad.CheckedChanged
      bNotepad = chkNotepad.Checked
   End Sub
   ''' <summary>
   ''' Print and Save share this handler; the sender decides which path runs.
   ''' </summary>
   Private Sub btnGo_Click(sender As System.Object, e As System.EventArgs) Handles btnPrint.Click, btnSave.Click
      ' The form is closed first, but the output below is still produced inside this handler,
      ' under a marquee progress bar.
      Me.Close()
      ProgressBar.NewProgressBar_1(1, "Preparing Data", "Dump_ListView_Load", ProgressBarStyle.Marquee, True)
      bPrint = sender Is btnPrint
      If bPrint Then
         NextDoc()
      Else
         Append()
      End If
      ProgressBar.CloseProgressBar_1()
   End Sub
   ''' <summary>
   ''' Adds another ListView to the session opened by Open without showing the form. It uses the
   ''' mode stored in bPrint; when saving, pass bEnd_ False to keep accumulating in listDump, and
   ''' True on the last call to write the file.
   ''' </summary>
   Friend Function Add(lv_ As ListView, sTitleBar_ As String, sTitle_ As String, bEnd_ As Boolean) As Boolean
      lv = lv_
      list = Nothing
      sTitleBar = sTitleBar_
      sTitle = sTitle_
      bEnd = bEnd_
      If bPrint Then
         NextDoc()
      Else
         Append()
      End If
      Return bReturn
   End Function
   ''' <summary>
   ''' Measures the content with the printer's graphics, centers the titles, picks the page
   ''' orientation, then prints. Printer_PrintPage is raised once for each page.
   ''' </summary>
   Friend Function NextDoc() As Boolean
      If font_PrintPage_Item IsNot Nothing Then font_PrintPage_Item.Dispose()
      If font_PrintPage_Header IsNot Nothing Then font_PrintPage_Header.Dispose()
      If font_PrintPage_Title IsNot Nothing Then font_PrintPage_Title.Dispose()
      font_PrintPage_Item = New Font("Arial", 9, FontStyle.Regular)
      font_PrintPage_Header = New Font("Arial", 9, FontStyle.Underline)
      font_PrintPage_Title = New Font("Arial", 10, FontStyle.Bold)
      Dim nWidthTotal As Int32, nOrig As Int32, i As Int32, s As String
      bReturn = True
      Dim g As Graphics = PrinterSettings.CreateMeasurementGraphics
      If lv Is Nothing = False AndAlso list Is Nothing Then
         ' Each column starts at its header width, with a minimum of 20.
         ReDim nWidth(lv.Columns.Count - 1)
         For i = 0 To lv.Columns.Count - 1                              'the width of each column (just headers)
            nWidth(i) = g.MeasureString(lv.Columns(i).Text, font_PrintPage_Header).Width
            If nWidth(i) < 20 Then nWidth(i) = 20
         Next
         'need to widen columns to contain biggest item
         For i = 0 To lv.Items.Count - 1
            For j = 0 To lv.Columns.Count - 1
               ' Items with fewer subitems than there are columns leave the missing columns
               ' unmeasured.
               If j < lv.Items(i).SubItems.Count Then
                  nWidth(j) = Math.Max(CInt(g.MeasureString(lv.Items(i).SubItems(j).Text, font_PrintPage_Item).Width), nWidth(j))
               End If
            Next
         Next
         ' Total equals the first column plus each further column and a 15 gap, the same step
         ' Printer_PrintPage uses; widths 40, 60, 30 give 40+75+45 = 160.
         nWidthTotal = nWidth(0)
         For i = 1 To lv.Columns.Count - 1                              'total width
            nWidthTotal += nWidth(i) + 15
         Next
         ' A group name wider than the columns widens the total.
         For i = 0 To lv.Groups.Count - 1
            nWidthTotal = Math.Max(CInt(g.MeasureString(lv.Groups.Item(i).ToString, font_PrintPage_Item).Width), nWidthTotal)
         Next
      ElseIf list Is Nothing = False Then
         ' Walks backward so each insert only shifts lines already visited. A line such as vbCrLf
         ' & "Totals" becomes an empty line followed by "Totals".
         For i = list.Count - 1 To 0 Step -1
            If list(i).StartsWith(vbCrLf) And list(i).Length > 2 Then
               list.Insert(i, "")
               list(i + 1) = list(i + 1).Substring(2)
            End If
         Next
         nWidthTotal = 0
         ' Widest line in the title font, leaving out the last line of the list.
         For i = 0 To list.Count - 2
            nWidthTotal = Math.Max(CInt(g.MeasureString(list(i).ToString, font_PrintPage_Title).Width), nWidthTotal)
         Next
         'center title
         If sTitleBar <> "" Then
            ' nOrig is half the spare width; spaces are added two at a time until they reach it. A
            ' total of 300 with a title width of 100 gives nOrig 100.
            nOrig = (nWidthTotal - CInt(g.MeasureString(sTitleBar, font_PrintPage_Title).Width)) \ 2
            s = ""
            If nOrig > 0 Then
               Do Until g.MeasureString("  " & s & "*", font_PrintPage_Title).Width >= nOrig
                  s &= "  "
               Loop
            End If
            sTitleBar = s & sTitleBar
         End If
      Else
         bReturn = False
      End If
      ' Centered the same way against the total width; it is skipped when neither branch above
      ' produced a width.
      If bReturn AndAlso sTitle <> "" Then
         nOrig = (nWidthTotal - CInt(g.MeasureString(sTitle, font_PrintPage_Title).Width)) \ 2
         s = ""
         If nOrig > 0 Then
            Do Until g.MeasureString("  " & s & "*", font_PrintPage_Title).Width >= nOrig
               s &= "  "
            Loop
         End If
         sTitle = s & sTitle
      End If
      g.Dispose()
      ' Landscape is chosen when the content is wider than the paper width less 100.
      Printer.DefaultPageSettings.Landscape = nWidthTotal > Printer.DefaultPageSettings.PaperSize.Width - 100
      ' Page 1 makes Printer_PrintPage reset its resume position.
      nPage_PrintPage = 1
      Printer.Print()
      Return bReturn
   End Function
   Private Function Append() As Boolean
      ' This local nWidth hides the shared array, so text widths do not disturb the print column
      ' widths.
      Dim proc As New Process, s, sPath As String, iSpaces As Integer, nWidth() As Integer = {}, fontDump As Font, lvi As ListViewItem
      If lv IsNot Nothing Then
         ' Fixed-width font, so padding with spaces lines up the columns in a text editor.
         fontDump = New Font("Lucida Console", 9, FontStyle.Regular)
         ReDim nWidth(lv.Columns.Count - 1)
         For i = 0 To lv.Columns.Count - 1
            nWidth(i) = TextRenderer.MeasureText(lv.Columns(i).Text, fontDump, New Size(0, 0), TextFormatFlags.ExpandTabs).Width
         Next
         For i = 0 To lv.Items.Count - 1
            lvi = lv.Items(i)
            ' Subitems beyond the number of columns are ignored.
            For j = 0 To Math.Min(lvi.SubItems.Count, nWidth.Length) - 1
               nWidth(j) = Math.Max(TextRenderer.MeasureText(lvi.SubItems(j).Text, fontDump, New Size(0, 0), TextFormatFlags.ExpandTabs).Width, nWidth(j))
            Next
         Next
         If sTitle <> "" Then
            s = sTitle
         Else
            ' Without a title, the heading shows this text followed by the file name.
            s = "File: AIFP\Work\" & sFileName
         End If
         iSpaces = 0
         For i = 0 To lv.Columns.Count - 1
            iSpaces += nWidth(i)
         Next
         ' Indent is half of (summed column widths minus heading width), floored at 0, then built
         ' from four-space steps until it measures at least that. Widths summing to 400 with a
         ' 100-wide heading give 150.
         iSpaces = (iSpaces - TextRenderer.MeasureText(s, fontDump).Width) \ 2
         If iSpaces < 0 Then iSpaces = 0
         sPath = ""
         Do Until TextRenderer.MeasureText(sPath & "    ", fontDump).Width >= iSpaces
            sPath &= "    "
         Loop
         ' The heading is set off by blank lines through the embedded line breaks.
         If s <> "" Then listDump.Add(vbCrLf & sPath & s & vbCrLf)
         s = ""
         For i = 0 To lv.Columns.Count - 1
            ' Each column is padded to its measured width plus 10.
            s &= PadToColumnWidth_Dump(lv.Columns(i).Text, fontDump, nWidth(i) + 10)
         Next
         listDump.Add(s)
         listDump.Add("")
         ' Grouped output lists each group name, then its items in ListView order, then a blank
         ' line. Items whose Group is not one of lv.Groups are not written in this mode.
         If lv.Groups.Count > 0 Then
            For Each lvg As Object In lv.Groups
               listDump.Add(lvg.ToString & vbCrLf)
               For i = 0 To lv.Items.Count - 1
                  lvi = lv.Items(i)
                  If lvi.Group Is lvg Then
                     s = ""
                     For j = 0 To lvi.SubItems.Count - 1
                        If j < lvi.SubItems.Count AndAlso j < nWidth.Length Then
                           s &= PadToColumnWidth_Dump(lvi.SubItems(j).Text, fontDump, nWidth(j) + 10)
                        End If
                     Next
                     listDump.Add(s)
                  End If
               Next
               listDump.Add("")
            Next
         Else
            For i As Int32 = 0 To lv.Items.Count - 1
               lvi = lv.Items(i)
               s = ""
               For j = 0 To lvi.SubItems.Count - 1
                  If j < lvi.SubItems.Count AndAlso j < nWidth.Length Then
                     s &= PadToColumnWidth_Dump(lvi.SubItems(j).Text, fontDump, nWidth(j) + 10)
                  End If
               Next
               listDump.Add(s)
            Next
         End If
         fontDump.Dispose()
         ' Without bEnd nothing is written and True is returned, leaving listDump for later Add
         ' calls.
         If bEnd Then
            ' The file goes under the Work folder of the startup path, with ".txt" appended when
            ' the name lacks it.
            sPath = Application.StartupPath & "\Work\" & sFileName
            If sPath.EndsWith(".txt", System.StringComparison.OrdinalIgnoreCase) = False Then sPath &= ".txt"
            ' List input writes the caller's list unchanged; ListView input writes the accumulated
            ' listDump, including the title bar line added on Load.
            If list Is Nothing Then
               bReturn = Files_Text.WriteTextFile_List(sPath, listDump, 0)
            Else
               bReturn = Files_Text.WriteTextFile_List(sPath, list, 0)
            End If
            ProgressBar.CloseProgressBar_1()
            Application.DoEvents()
            ' Starting the process with the file name opens the text file in its associated
            ' program; any failure is reported and turns the result False.
            If bReturn = True And bNotepad = True And bEnd = True Then
               Try
                  proc.EnableRaisingEvents = True
                  proc.StartInfo.FileName = sPath
                  proc.StartInfo.WindowStyle = ProcessWindowStyle.Normal
                  proc.Start()
                  proc.WaitForInputIdle()
               Catch ex As Exception
                  Files_General_IO.ExMessage("Unable to dump list to Notepad", "", ex.Message, True)
                  bReturn = False
               End Try
            End If
         Else
            bReturn = True
         End If
      ElseIf list Is Nothing Then
         bReturn = False
      End If
      Return bReturn
   End Function
   Private Function PadToColumnWidth_Dump(sText As String, ByRef fontText As Font, nWidth As Int32) As String
      ' Padded mode appends spaces one at a time until the text plus one space measures at least
      ' nWidth, then adds two more. Other separators simply append the separator without aligning.
      If sSeparator = " " Then
         Do Until TextRenderer.MeasureText(sText & " ", fontText, New Size(0, 0), TextFormatFlags.ExpandTabs).Width >= nWidth
            sText &= " "
         Loop
         sText &= "  "
      Else
         sText &= sSeparator
      End If
      Return sText
   End Function
   Private Function PadToColumnWidth_Print(ByRef g As Graphics, sText As String, ByRef fontText As Font, nWidth As Int32) As String
      ' Pads until the text plus " |" reaches nWidth, then appends three spaces.
      Do Until g.MeasureString(sText & " |", fontText).Width >= nWidth
         sText &= " "
      Loop
      Return sText & "   "
   End Function
   ''' <summary>
   ''' Runs once per page. The shared iStart, iGroup and i_PrintPage carry the position from one
   ''' page to the next, and bDone decides HasMorePages.
   ''' </summary>
   Private Sub Printer_PrintPage(sender As System.Object, e As System.Drawing.Printing.PrintPageEventArgs) Handles Printer.PrintPage
      Dim nPrint_Strings, nTop, nFontH As Int32 : Dim ii, i, j As Int32
      Dim sOut As String
      Dim nMarginLeft As Int32 = 25, nMarginV As Int32 = 25, iXStart As Int32
      If nPage_PrintPage = 1 AndAlso lv IsNot Nothing Then
         iStart = 0
         i_PrintPage = 0
         iGroup = -1
      End If
      ' One line step is the item font height plus one.
      nFontH = CInt(font_PrintPage_Item.GetHeight(e.Graphics) + 1)
      nTop = nMarginV
      bDone = False
      If sTitleBar <> "" Then
         sOut = sTitleBar
         ' Pages after the first mark the title bar as continued.
         If nPage_PrintPage > 1 Then sOut &= " con't"
         e.Graphics.DrawString(sOut, font_PrintPage_Title, System.Drawing.Brushes.Black, nMarginLeft, nTop)
         nTop += nFontH * 3 \ 2
      End If
      If sTitle <> "" Then
         e.Graphics.DrawString(sTitle, font_PrintPage_Title, System.Drawing.Brushes.Black, nMarginLeft, nTop)
         nTop += nFontH * 3 \ 2
      End If
      If lv IsNot Nothing AndAlso list Is Nothing Then
         iXStart = nMarginLeft
         For i = 0 To lv.Columns.Count - 1
            e.Graphics.DrawString(lv.Columns(i).Text, font_PrintPage_Header, System.Drawing.Brushes.Black, iXStart, nTop)
            iXStart += nWidth(i) + 15
         Next
         nTop += nFontH * 3 \ 2
         iXStart = nMarginLeft
         If lv.Groups.Count > 0 Then
            If iGroup < 0 Then iGroup = 0
            For i = iGroup To lv.Groups.Count - 1
               ' A group header is printed only when a group starts from its first item, and only
               ' if three lines still fit; otherwise the page ends and the header goes on the next
               ' page.
               If iStart = 0 Then
                  'print group header
                  If nTop + nFontH * 3 + nMarginV > e.PageBounds.Height - 25 Then Exit For
                  e.Graphics.DrawString(lv.Groups(i).ToString, font_PrintPage_Item, System.Drawing.Brushes.Black, iXStart, nTop)
                  nTop += nFontH * 2
               End If
               For ii = iStart To lv.Items.Count - 1
                  ' Matches against lv.Groups(iGroup), the group being resumed, which equals i on
                  ' the first pass.
                  If lv.Items(ii).Group Is lv.Groups(iGroup) Then
                     'print line
                     For j = 0 To lv.Columns.Count - 1
                        If j < lv.Items(ii).SubItems.Count Then
                           e.Graphics.DrawString(lv.Items(ii).SubItems(j).Text, font_PrintPage_Item, System.Drawing.Brushes.Black, iXStart, nTop)
                           iXStart += nWidth(j) + 15
                        End If
                     Next
                     i_PrintPage += 1
                     nTop += nFontH
                     iXStart = nMarginLeft
                     'check for end  of page
                     If nTop + nFontH + nMarginV > e.PageBounds.Height - 25 Then Exit For
                  End If
               Next ii
               ' After a page break ii is the last item printed, so printing resumes after it:
               ' breaking at item 6 gives iStart 7. A finished scan leaves ii at Items.Count,
               ' which moves to the next group.
               iStart = ii + 1
               If iStart >= lv.Items.Count Then
                  iGroup += 1
                  iStart = 0
                  nTop += nFontH
               End If
               ' A group cut off mid-page ends this page; the rest of the group continues on the
               ' next.
               If iStart > 0 Then Exit For
            Next i
            bDone = iGroup >= lv.Groups.Count
         Else
            For ii = iStart To lv.Items.Count - 1
               'print line
               For j = 0 To lv.Columns.Count - 1
                  If j < lv.Items(ii).SubItems.Count Then
                     e.Graphics.DrawString(lv.Items(ii).SubItems(j).Text, font_PrintPage_Item, System.Drawing.Brushes.Black, iXStart, nTop)
                     iXStart += nWidth(j) + 15
                  End If
               Next
               i_PrintPage += 1
               nTop += nFontH
               iXStart = nMarginLeft
               'check for end  of page
               If nTop + nFontH + nMarginV > e.PageBounds.Height - 25 Then Exit For
            Next ii
            ' Same resume rule as the grouped branch.
            iStart = ii + 1
            bDone = iStart >= lv.Items.Count
         End If
      Else
         ' Rows per page is (page height - 100) divided by the font height; a height of 1100 and a
         ' font height of 15 give 67 rows. The local ii counts rows on this page from 0.
         nPrint_Strings = CInt((font_PrintPage_Item.GetHeight(e.Graphics)))
         Do Until i_PrintPage > list.Count - 1 Or ii >= CInt((e.PageBounds.Height - 100) / nPrint_Strings)
            e.Graphics.DrawString(list(i_PrintPage).ToString, font_PrintPage_Item, System.Drawing.Brushes.Black, nMarginLeft, nTop + (ii * nFontH))
            ii += 1
            i_PrintPage += 1
         Loop
         bDone = i_PrintPage >= list.Count
      End If
      nPage_PrintPage += 1
      If bDone Then ProgressBar.CloseProgressBar_1()
      ' More pages are requested until every item or line has been drawn.
      e.HasMorePages = bDone = False
   End Sub
End Class
