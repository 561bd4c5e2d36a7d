Imports System.Reflection

''' <summary>
''' Opening a file, page moves, named destinations, bookmarks and the fit to the width.
''' </summary>
Public Class ViewerTests

    ''' <summary>
    ''' The width of the viewer's page panel beside its scroll bar, which a fitted page fills.
    ''' </summary>
    Private Function FitWidth(ByVal Form As frmPDFViewer) As Integer
        ' This uses the same width that DisplayCurrentPage divides by the page's width in points
        ' to pick its resolution.
        Return Form.QSSNETPDFView1.pnlPage.ClientSize.Width - SystemInformation.VerticalScrollBarWidth
    End Function

    <Fact>
    Public Sub StartShowsPageOneFittedToTheWidth()
        Dim Form = Open(DocCommand(""))
        Try
            ' The scroll bar's maximum equals the page count of 3.
            Assert.Equal(3, Form.VScrollBar1.Maximum)
            Assert.Equal(1, Form.QSSNETPDFView1.CurrentPageNumber)
            Assert.Equal(1, PageShown(Form))
            ' The resolution is floored, so the image can be up to one resolution step narrower
            ' than the fit width. With a 612-point page, one step is 612/72 = 8.5 pixels. For
            ' example, a width of 700 gives floor(82.35) = 82, and 82 × 8.5 = 697 pixels.
            Assert.InRange(Form.QSSNETPDFView1.picPage.Image.Width, FitWidth(Form) - 10, FitWidth(Form))
        Finally
            Form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ANamedDestinationOpensItsPage()
        ' Here filefromtype carries the named destination Third, which is on page 3.
        Dim Form = Open(DocCommand(";filefromtype=Third"))
        Try
            Assert.Equal(3, Form.QSSNETPDFView1.CurrentPageNumber)
            Assert.Equal(3, PageShown(Form))
        Finally
            Form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub KeysAndTheScrollBarMoveAPageWithinTheDocument()
        Dim Form = Open(DocCommand(""))
        Try
            ' Down moves to page 2, and the tooltip shows the same text as the PageChange event.
            PressKey(Form, Keys.Down)
            Assert.Equal(2, PageShown(Form))
            Assert.Equal("Page 2 of 3", Form.ToolTip1.GetToolTip(Form.VScrollBar1))
            PressKey(Form, Keys.PageDown)
            ' Two forward moves from page 2 end on page 3, the last page.
            PressKey(Form, Keys.Right)
            Assert.Equal(3, Form.QSSNETPDFView1.CurrentPageNumber)
            Assert.Equal("Page 3 of 3", Form.ToolTip1.GetToolTip(Form.VScrollBar1))
            PressKey(Form, Keys.Up)
            Assert.Equal(2, PageShown(Form))

            ' Setting Value alone raises no Scroll event, so OnScroll is called as a user's scroll
            ' to page 1 would call it.
            Form.VScrollBar1.Value = 1
            GetType(ScrollBar).GetMethod("OnScroll", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Form.VScrollBar1, New Object() {New ScrollEventArgs(ScrollEventType.SmallDecrement, 1)})
            Assert.Equal(1, PageShown(Form))
            ' LastPageNumber records page 2, the page left by the scroll.
            Assert.Equal(2, Form.QSSNETPDFView1.LastPageNumber)
        Finally
            Form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ABookmarkShowsItsPage()
        Dim Form = Open(DocCommand(""))
        Dim Bookmarks As TreeView = Form.QSSNETPDFView1.tvBookmarks
        Try
            ' Only the top-level nodes are listed, since Three is a child of Two.
            Assert.Equal({"Two", "One"}, Bookmarks.Nodes.Cast(Of TreeNode).Select(Function(Node) Node.Text))
            ' Selecting a node raises AfterSelect, which reads the node's iTextOutline and shows
            ' its page.
            Bookmarks.SelectedNode = Bookmarks.Nodes(0).Nodes(0)
            Assert.Equal(3, PageShown(Form))
            ' "One" leads to its page through the named destination First.
            Bookmarks.SelectedNode = Bookmarks.Nodes(1)
            Assert.Equal(1, PageShown(Form))
        Finally
            Form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub AMissingFileLeavesTheViewerEmpty()
        ' LoadFile returns before reading a file that does not exist, leaving a page count of 0
        ' and no image.
        Dim Form = Open("cmd=pdfview;filefrompath=" + Folder() + ";filefrom=missing.pdf")
        Try
            Assert.Equal(0, Form.QSSNETPDFView1.PDFPageCount)
            Assert.Null(Form.QSSNETPDFView1.picPage.Image)
        Finally
            Form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub OpenShowsTheTypedFile()
        ' The command has no file, so the path is typed into txtFile and opened with the Open
        ' button.
        Dim Form = Open("cmd=pdfview")
        Try
            Form.txtFile.Text = Path.Combine(Folder(), "doc.pdf")
            Form.btnOpen.PerformClick()
            Assert.Equal(3, Form.QSSNETPDFView1.PDFPageCount)
            Assert.Equal(1, PageShown(Form))
            ' The Open button is disabled after a file has been opened.
            Assert.False(Form.btnOpen.Enabled)
        Finally
            Form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub ResizeEndFitsThePageToTheNewWidth()
        Dim Form = Open(DocCommand(""))
        Try
            ' A width change alone is not checked. OnResizeEnd is called as it is at the end of a
            ' user's drag, and the page is then fitted again to the new width.
            Form.Width += 200
            Application.DoEvents()
            GetType(Form).GetMethod("OnResizeEnd", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Form, New Object() {EventArgs.Empty})
            Assert.InRange(Form.QSSNETPDFView1.picPage.Image.Width, FitWidth(Form) - 10, FitWidth(Form))
        Finally
            Form.Close()
        End Try
    End Sub

End Class
