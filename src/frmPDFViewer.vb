' A form hosts a PDF viewer control, opens the file named by process parameters when it loads, and
' keeps a vertical scroll bar in step with the control's current page. Keys and scrolling move
' pages through one sequence: record the last page, set the current page from the scroll bar
' value, then redisplay. The window's size and position are restored from user settings on load,
' clamped to the screen working area, and saved back on close, after which the viewer control is
' disposed.
Imports System.Xml.Serialization
Imports System.Diagnostics


Public Class frmPDFViewer
    ''' <summary>
    ''' Errors while activating the help window are swallowed so that the settings below are still
    ''' saved before the viewer control is disposed.
    ''' </summary>
    Private Sub frmPDFViewer_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            Dim proc1() As Diagnostics.Process
            proc1 = Diagnostics.Process.GetProcessesByName("qssnethelp")
            Dim p As Process
            For Each p In proc1
                ' Processes without a main window are skipped, since there is no window to
                ' activate.
                If p.MainWindowHandle <> IntPtr.Zero Then
                    AppActivate(p.Id)
                End If
            Next
        Catch ex As Exception
        End Try
        My.Settings.frmPDFViewerWidth = Me.Width
        My.Settings.frmPDFViewerHeight = Me.Height
        My.Settings.frmPDFViewerLeft = Me.Left
        My.Settings.frmPDFViewerTop = Me.Top
        My.Settings.Save()
        QSSNETPDFView1.Dispose()
    End Sub

    Private Sub frmPDFViewer_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' The scroll bar value is the page number source, bounded by 1 and Maximum; on page 1, Up
        ' leaves the value at 1 but still records page 1 as the last page and redisplays it.
        If e.KeyCode = Keys.Up Or e.KeyCode = Keys.PageUp Or e.KeyCode = Keys.Left Then
            QSSNETPDFView1.LastPageNumber = QSSNETPDFView1.CurrentPageNumber
            If VScrollBar1.Value > 1 Then VScrollBar1.Value -= 1
            QSSNETPDFView1.CurrentPageNumber = VScrollBar1.Value
            QSSNETPDFView1.DisplayCurrentPage()
        End If
        If e.KeyCode = Keys.Down Or e.KeyCode = Keys.PageDown Or e.KeyCode = Keys.Right Then
            QSSNETPDFView1.LastPageNumber = QSSNETPDFView1.CurrentPageNumber
            If VScrollBar1.Value < VScrollBar1.Maximum Then VScrollBar1.Value += 1
            QSSNETPDFView1.CurrentPageNumber = VScrollBar1.Value
            QSSNETPDFView1.DisplayCurrentPage()
        End If
        ' Ctrl+F moves focus to the viewer's search box.
        If e.KeyCode = Keys.F And e.Control Then
            QSSNETPDFView1.tbSearchText.Focus()
        End If
        ' Enter searches only when the search box has focus, and opens the typed file only when
        ' Open is enabled, meaning the text changed since the last open.
        If e.KeyCode = Keys.Enter And QSSNETPDFView1.tbSearchText.Focused Then QSSNETPDFView1.DoSearch()
        If e.KeyCode = Keys.Enter And txtFile.Focused And btnOpen.Enabled Then OpenFile()
        ' Ctrl+S shows the current page's text and Ctrl+X closes the form.
        If e.KeyCode = Keys.S And e.Control Then ShowText()
        If e.KeyCode = Keys.X And e.Control Then Me.Close()
    End Sub


    Private Sub frmPDFViewer_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' set default form location
            Me.Top = 0
            Me.Left = 0
            ' Filling the primary screen is the fallback if reading or applying the saved settings
            ' throws.
            Me.Width = Screen.PrimaryScreen.Bounds.Width
            Me.Height = Screen.PrimaryScreen.Bounds.Height

            Dim frmWidth As Integer = My.Settings.frmPDFViewerWidth
            Dim frmHeight As Integer = My.Settings.frmPDFViewerHeight
            Dim frmLeft As Integer = My.Settings.frmPDFViewerLeft
            Dim frmTop As Integer = My.Settings.frmPDFViewerTop

            ' Example: with a working area of left 0 and width 1920, a saved left of 100 and width
            ' 1900 gives 2000 > 1920, so left resets to 0; a saved width of 2000 is first cut to
            ' 1920.
            If frmLeft < My.Computer.Screen.WorkingArea.Left Then frmLeft = My.Computer.Screen.WorkingArea.Left
            If frmTop < My.Computer.Screen.WorkingArea.Top Then frmTop = My.Computer.Screen.WorkingArea.Top

            If frmWidth > My.Computer.Screen.WorkingArea.Width Then frmWidth = My.Computer.Screen.WorkingArea.Width
            If frmHeight > My.Computer.Screen.WorkingArea.Height Then frmHeight = My.Computer.Screen.WorkingArea.Height

            If frmLeft + frmWidth > My.Computer.Screen.WorkingArea.Width Then frmLeft = My.Computer.Screen.WorkingArea.Left
            If frmTop + frmHeight > My.Computer.Screen.WorkingArea.Height Then frmTop = My.Computer.Screen.WorkingArea.Top

            Me.Left = frmLeft
            Me.Top = frmTop
            Me.Width = frmWidth
            Me.Height = frmHeight
        Catch ex As Exception
        End Try

        ' A trailing backslash is added so that joining gives a path, e.g. "C:\docs" and "a.pdf"
        ' become "C:\docs\a.pdf".
        Dim tHomePath As String = EntryPoint._ProcessParms.Item("filefrompath")
        If Not tHomePath.EndsWith("\") Then tHomePath &= "\"

        Dim tFileName As String = EntryPoint._ProcessParms.Item("filefrom")
        Dim tNamedest As String = EntryPoint._ProcessParms.Item("filefromtype")

        If tNamedest.Length > 0 Then
            QSSNETPDFView1.Namedest = tNamedest
        Else
            QSSNETPDFView1.Namedest = ""
        End If
        
        Try
            Dim proc1() As Diagnostics.Process
            proc1 = Diagnostics.Process.GetProcessesByName("qsscontrolcenter")
            Dim p As Process
            For Each p In proc1
                If p.MainWindowHandle <> IntPtr.Zero Then
                End If
            Next
        Catch ex As Exception

        End Try

        If tFileName.Length > 0 Then
            ' Setting the text fires TextChanged, which enables Open, so it is disabled again
            ' afterwards; InitDisplayMode runs before PDFPageCount is read for the scroll bar's
            ' maximum.
            txtFile.Text = tHomePath & tFileName
            QSSNETPDFView1.FileName = txtFile.Text
            btnOpen.Enabled = False
            QSSNETPDFView1.InitDisplayMode()
            VScrollBar1.Maximum = QSSNETPDFView1.PDFPageCount
            btnShowText.Focus()
        End If
        ' TopMost is set briefly and cleared after DoEvents to bring the window to the front
        ' without keeping it on top; this is done only in the Normal state.
        Try
            Me.Show()
            Me.Visible = True
            If Me.WindowState = FormWindowState.Normal Then
                Me.TopMost = True
            End If
            Application.DoEvents()
            If Me.WindowState = FormWindowState.Normal Then
                Me.TopMost = False
            End If
        Catch ex As Exception

        End Try
    End Sub 'frmPDFViewer_Load

    Private Sub btnSelect_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSelect.Click
        ' The chosen name is copied into the text box, and Open is disabled after that change has
        ' re-enabled it.
        QSSNETPDFView1.SelectFile()
        txtFile.Text = QSSNETPDFView1.FileName
        btnOpen.Enabled = False
    End Sub

   
    Private Sub rbXPDF_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles rbXPDF.CheckedChanged
        If rbXPDF.Checked Then
            QSSNETPDFView1.UseXPDF = True
        Else
            QSSNETPDFView1.UseXPDF = False
        End If
        ' After switching UseXPDF, the current file name is assigned to the control again when one
        ' is present.
        If txtFile.Text.Length > 0 Then
            QSSNETPDFView1.FileName = txtFile.Text
        End If
    End Sub

    Private Sub btnShowText_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnShowText.Click
        ShowText()
    End Sub


    ''' <summary>
    ''' Shows the OCR text of the current page in a modal dialog, which is disposed once closed
    ''' because ShowDialog does not dispose it.
    ''' </summary>
    Private Sub ShowText()

        Dim TextForm As New frmShowText
        TextForm.txtText.Text = QSSNETPDFView1.OCRCurrentPage()
        TextForm.ShowDialog()
        TextForm.Dispose()

    End Sub

    Private Sub btnExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnExit.Click
        Me.Close()
    End Sub

    Private Sub frmPDFViewer_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize
        ' Enforces a minimum of 800 by 600 only in the Normal state, so maximized and minimized
        ' sizes are left alone.
        If Me.WindowState = FormWindowState.Normal Then
            If Me.Width < 800 Then Me.Width = 800
            If Me.Height < 600 Then Me.Height = 600
        End If
    End Sub

    Private Sub txtFile_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txtFile.TextChanged
        ' Any edit to the path enables Open; the code paths that set the text themselves disable
        ' it again.
        btnOpen.Enabled = True
    End Sub

    Private Sub btnOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpen.Click
        OpenFile()
    End Sub

    Private Sub OpenFile()
        QSSNETPDFView1.FileName = txtFile.Text
        btnOpen.Enabled = False
    End Sub

    Private Sub frmPDFViewer_ResizeEnd(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.ResizeEnd
        ' Zoom is reset once, when a drag resize ends, rather than on every Resize event.
        QSSNETPDFView1.PageZoomReset()
    End Sub

    Private Sub btnHelpMain_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelpMain.Click
        ' Only brings a running help process's window to the front; no process is started.
        Try
            Dim proc1() As Diagnostics.Process
            proc1 = Diagnostics.Process.GetProcessesByName("qssnethelp")
            Dim p As Process
            For Each p In proc1
                If p.MainWindowHandle <> IntPtr.Zero Then
                    AppActivate(p.Id)
                End If
            Next
        Catch ex As Exception
        End Try

    End Sub

    Private Sub VScrollBar1_Scroll(ByVal sender As Object, ByVal e As System.Windows.Forms.ScrollEventArgs) Handles VScrollBar1.Scroll
        ' Uses the same page sequence as the arrow keys, with the value already changed by the
        ' scroll.
        QSSNETPDFView1.LastPageNumber = QSSNETPDFView1.CurrentPageNumber
        QSSNETPDFView1.CurrentPageNumber = VScrollBar1.Value
        QSSNETPDFView1.DisplayCurrentPage()
    End Sub

    Private Sub QSSNETPDFView1_PageChange(ByVal PageInfo As String) Handles QSSNETPDFView1.PageChange
        ' The text the control sends with each page change becomes the scroll bar's tooltip.
        ToolTip1.SetToolTip(VScrollBar1, PageInfo)
    End Sub

End Class 'frmPDFViewer
