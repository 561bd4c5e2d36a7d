''' <summary>
''' The two engines, the text of a page and the search.
''' </summary>
Public Class EngineTests

    ''' <summary>
    ''' Presses Ctrl+S and returns the text that frmShowText shows, closing it.
    ''' </summary>
    Private Function ShownText(ByVal Form As frmPDFViewer) As String
        ' Text stays Nothing if no frmShowText window appears while the key press is being
        ' handled. The timer ticks every 200 ms, reads the dialog's text box and closes the
        ' dialog.
        Dim Text As String = Nothing
        Dim Closer As New Timer()
        Closer.Interval = 200
        AddHandler Closer.Tick, Sub()
                                    Dim Dialog = Application.OpenForms.OfType(Of frmShowText)().FirstOrDefault()
                                    If Dialog Is Nothing Then Return
                                    Text = Dialog.txtText.Text
                                    Dialog.Close()
                                End Sub
        ' The timer has to run before the key press. Ctrl+S shows frmShowText with ShowDialog, so
        ' PressKey does not return until the dialog closes. The timer's ticks are handled by the
        ' dialog's own message loop, and the tick closes it.
        Closer.Start()
        PressKey(Form, Keys.Control Or Keys.S)
        ' Disposing the timer after the dialog has closed stops any later tick.
        Closer.Dispose()
        Return Text
    End Function

    <Theory>
    <InlineData(True)>
    <InlineData(False)>
    Public Sub TheChosenEngineDrawsThePageAndGivesItsText(ByVal UseXPDF As Boolean)
        Dim Form = Open(DocCommand(""))
        Try
            ' Choosing Ghostscript first means that in the True case, checking rbXPDF is a real
            ' switch from the other engine. In the False case, Ghostscript stays chosen.
            Form.rbGS.Checked = True
            If UseXPDF Then Form.rbXPDF.Checked = True
            Assert.Equal(UseXPDF, Form.QSSNETPDFView1.UseXPDF)
            Assert.Equal(1, PageShown(Form))
            ' Down moves to page 2, the green page. Its text holds "bravo", so both the drawing
            ' and the text of the chosen engine are checked.
            PressKey(Form, Keys.Down)
            Assert.Equal(2, PageShown(Form))
            Assert.Contains("bravo", ShownText(Form))
        Finally
            Form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub SearchShowsTheNextPageThatHoldsTheText()
        Dim Form = Open(DocCommand(""))
        Try
            ' Ctrl+F must put the focus in the search box. Enter with the box still empty makes
            ' DoSearch return at once, so page 1 stays shown.
            PressKey(Form, Keys.Control Or Keys.F)
            Assert.True(Form.QSSNETPDFView1.tbSearchText.Focused)
            PressKey(Form, Keys.Enter)
            Assert.Equal(1, PageShown(Form))

            ' Upper case still finds "charlie" because the search ignores case. From page 1 the
            ' pages are tried in the order (1+1-1) Mod 3 + 1 = 2, then 3.
            Form.QSSNETPDFView1.tbSearchText.Text = "CHARLIE"
            PressKey(Form, Keys.Enter)
            Assert.Equal(3, PageShown(Form))
            ' LastPageNumber keeps the page that was shown before the search moved away from it.
            Assert.Equal(1, Form.QSSNETPDFView1.LastPageNumber)
            Assert.Equal("Page 3 of 3", Form.ToolTip1.GetToolTip(Form.VScrollBar1))
        Finally
            Form.Close()
        End Try
    End Sub

End Class
