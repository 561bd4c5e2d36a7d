Imports System.IO
Imports iTextSharp.text.pdf

''' <summary>
''' Shows one page of a PDF file at a time, fitted to the control's width, beside the file's
''' bookmarks. Pages are drawn by the XPDF tools or by Ghostscript, as UseXPDF says.
''' </summary>
Public Class PDFViewer

    ''' <summary>
    ''' Raised each time a page is shown, with text such as "Page 2 of 3".
    ''' </summary>
    Public Event PageChange(ByVal PageInfo As String)

    Private _FileName As String = Nothing
    Private _Namedest As String = ""
    Private _CurrentPageNumber As Integer = 0
    Private _LastPageNumber As Integer = 0
    Private _PDFPageCount As Integer = 0
    Private _UseXPDF As Boolean = True
    Private _AllowBookmarks As Boolean = True
    Private _ShowExportOptions As Boolean = False
    Private _ShowImportOption As Boolean = False
    ' Page widths in points, by page number less one, and the named destinations of the open file.
    Private _PageWidths As New List(Of Single)
    Private _NamedDestinations As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

    ''' <summary>
    ''' Setting the path of a PDF file opens it and shows its first page, or the page of Namedest.
    ''' Nothing, an empty path or a file that can't be read leaves the viewer empty.
    ''' </summary>
    Public Property FileName() As String
        Get
            Return _FileName
        End Get
        Set(ByVal value As String)
            _FileName = value
            LoadFile()
        End Set
    End Property

    Public Property Namedest() As String
        Get
            Return _Namedest
        End Get
        Set(ByVal value As String)
            _Namedest = value
        End Set
    End Property

    Public Property CurrentPageNumber() As Integer
        Get
            Return _CurrentPageNumber
        End Get
        Set(ByVal value As Integer)
            _CurrentPageNumber = value
        End Set
    End Property

    Public Property LastPageNumber() As Integer
        Get
            Return _LastPageNumber
        End Get
        Set(ByVal value As Integer)
            _LastPageNumber = value
        End Set
    End Property

    Public ReadOnly Property PDFPageCount() As Integer
        Get
            Return _PDFPageCount
        End Get
    End Property

    ''' <summary>
    ''' True draws pages with the XPDF tools, False with Ghostscript.
    ''' </summary>
    Public Property UseXPDF() As Boolean
        Get
            Return _UseXPDF
        End Get
        Set(ByVal value As Boolean)
            _UseXPDF = value
        End Set
    End Property

    Public Property AllowBookmarks() As Boolean
        Get
            Return _AllowBookmarks
        End Get
        Set(ByVal value As Boolean)
            _AllowBookmarks = value
            tvBookmarks.Visible = value
        End Set
    End Property

    Public Property ShowExportOptions() As Boolean
        Get
            Return _ShowExportOptions
        End Get
        Set(ByVal value As Boolean)
            _ShowExportOptions = value
        End Set
    End Property

    Public Property ShowImportOption() As Boolean
        Get
            Return _ShowImportOption
        End Get
        Set(ByVal value As Boolean)
            _ShowImportOption = value
        End Set
    End Property

    ''' <summary>
    ''' The open file's path for file calls and outside programs, "\" turned into the platform's
    ''' separator.
    ''' </summary>
    Private ReadOnly Property LocalFileName() As String
        Get
            Return _FileName.Replace("\"c, Path.DirectorySeparatorChar)
        End Get
    End Property

    Private Sub LoadFile()
        _PDFPageCount = 0
        _PageWidths.Clear()
        _NamedDestinations.Clear()
        tvBookmarks.Nodes.Clear()
        SetPageImage(Nothing)
        If String.IsNullOrEmpty(_FileName) OrElse Not File.Exists(LocalFileName) Then Return
        Try
            Dim Reader As New PdfReader(LocalFileName)
            For PageNumber As Integer = 1 To Reader.NumberOfPages
                _PageWidths.Add(Reader.GetPageSizeWithRotation(PageNumber).Width)
            Next
            For Each Destination In SimpleNamedDestination.GetNamedDestination(Reader, False)
                _NamedDestinations(Destination.Key) = Destination.Value
            Next
            Dim Outline = SimpleBookmark.GetBookmark(Reader)
            If Outline IsNot Nothing Then AddBookmarks(tvBookmarks.Nodes, Outline)
            _PDFPageCount = Reader.NumberOfPages
            Reader.Close()
        Catch ex As Exception
            tvBookmarks.Nodes.Clear()
            Return
        End Try
        InitDisplayMode()
    End Sub

    ''' <summary>
    ''' Adds a node for each outline entry, holding its iTextOutline, with its Kids as child nodes.
    ''' </summary>
    Private Sub AddBookmarks(ByVal Nodes As TreeNodeCollection, ByVal Entries As Object)
        For Each Entry In Entries
            Dim Mark As New iTextOutline
            Mark.Title = Entry("Title")
            Mark.Action = Entry("Action")
            Mark.Page = Entry("Page")
            Mark.Named = Entry("Named")
            ' A destination such as "2 XYZ 0 792 null" gives the page, then its left and top.
            Dim Parts() As String = Split(If(Mark.Page, ""), " ")
            If Parts.Length > 3 AndAlso Parts(1) = "XYZ" Then Mark.Position = New Point(CInt(Val(Parts(2))), CInt(Val(Parts(3))))
            Dim Node As TreeNode = Nodes.Add(Mark.Title)
            Node.Tag = Mark
            If Entry("Kids") IsNot Nothing Then AddBookmarks(Node.Nodes, Entry("Kids"))
        Next
    End Sub

    ''' <summary>
    ''' The page of a named destination, matched without regard to case; 0 when there is none.
    ''' </summary>
    Private Function NamedestPage(ByVal Name As String) As Integer
        If String.IsNullOrEmpty(Name) OrElse Not _NamedDestinations.ContainsKey(Name) Then Return 0
        Return CInt(Val(_NamedDestinations(Name)))
    End Function

    Private Sub tvBookmarks_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles tvBookmarks.AfterSelect
        Dim Mark As iTextOutline = CType(e.Node.Tag, iTextOutline)
        Dim PageNumber As Integer = CInt(Val(If(Mark.Page, "")))
        If PageNumber < 1 Then PageNumber = NamedestPage(Mark.Named)
        If PageNumber > 0 Then
            _LastPageNumber = _CurrentPageNumber
            _CurrentPageNumber = PageNumber
            DisplayCurrentPage()
        End If
    End Sub

    ''' <summary>
    ''' Fits pages to the width and shows the page of Namedest, or else page 1.
    ''' </summary>
    Public Sub InitDisplayMode()
        _CurrentPageNumber = NamedestPage(_Namedest)
        If _CurrentPageNumber < 1 Then _CurrentPageNumber = 1
        DisplayCurrentPage()
    End Sub

    ''' <summary>
    ''' Draws the current page again to fit the control's present width.
    ''' </summary>
    Public Sub PageZoomReset()
        DisplayCurrentPage()
    End Sub

    ''' <summary>
    ''' Shows CurrentPageNumber, kept within 1 and the page count, drawn to fit the width.
    ''' </summary>
    Public Sub DisplayCurrentPage()
        If _PDFPageCount < 1 Then Return
        If _CurrentPageNumber < 1 Then _CurrentPageNumber = 1
        If _CurrentPageNumber > _PDFPageCount Then _CurrentPageNumber = _PDFPageCount

        ' The resolution at which the page's width in points fills the panel beside its scroll bar.
        Dim Resolution As Integer = CInt(Math.Max(1, Math.Floor((pnlPage.ClientSize.Width - SystemInformation.VerticalScrollBarWidth) * 72 / _PageWidths(_CurrentPageNumber - 1))))
        Dim ImageFile As String = TempFileName()
        Try
            If _UseXPDF Then
                RunProgram("pdftoppm", String.Format("-png -singlefile -f {0} -l {0} -r {1} ""{2}"" ""{3}""", _CurrentPageNumber, Resolution, LocalFileName, ImageFile))
                ImageFile += ".png"
            Else
                ConvertPDF.GhostScript.Run({"-sDEVICE=png16m", "-dFirstPage=" & _CurrentPageNumber, "-dLastPage=" & _CurrentPageNumber, "-r" & Resolution, "-sOutputFile=" + ImageFile, LocalFileName})
            End If
            Using PageImage As Image = Image.FromFile(ImageFile)
                SetPageImage(New Bitmap(PageImage))
            End Using
            File.Delete(ImageFile)
        Catch ex As Exception
            SetPageImage(Nothing)
        End Try
        pnlPage.AutoScrollPosition = New Point(0, 0)
        RaiseEvent PageChange("Page " & _CurrentPageNumber & " of " & _PDFPageCount)
    End Sub

    ''' <summary>
    ''' A new path in the temporary folder for an engine's output.
    ''' </summary>
    Private Function TempFileName() As String
        Return Path.Combine(Path.GetTempPath(), "peldador_" + Guid.NewGuid().ToString("N"))
    End Function

    Private Sub SetPageImage(ByVal PageImage As Image)
        Dim OldImage As Image = picPage.Image
        picPage.Image = PageImage
        If OldImage IsNot Nothing Then OldImage.Dispose()
    End Sub

    ''' <summary>
    ''' The text of the current page, taken by the engine in use; empty when no file is open.
    ''' </summary>
    Public Function OCRCurrentPage() As String
        Return PageText(_CurrentPageNumber)
    End Function

    Private Function PageText(ByVal PageNumber As Integer) As String
        If _PDFPageCount < 1 Then Return ""
        Try
            If _UseXPDF Then
                Return RunProgram("pdftotext", String.Format("-f {0} -l {0} -enc UTF-8 -nopgbrk ""{1}"" -", PageNumber, LocalFileName))
            End If
            Dim TextFile As String = TempFileName()
            ConvertPDF.GhostScript.Run({"-sDEVICE=txtwrite", "-dFirstPage=" & PageNumber, "-dLastPage=" & PageNumber, "-sOutputFile=" + TextFile, LocalFileName})
            PageText = File.ReadAllText(TextFile)
            File.Delete(TextFile)
        Catch ex As Exception
            Return ""
        End Try
    End Function

    ''' <summary>
    ''' Shows the first page after the current one, going round to the start, whose text holds
    ''' tbSearchText without regard to case.
    ''' </summary>
    Public Sub DoSearch()
        Dim SearchText As String = tbSearchText.Text
        If SearchText.Length = 0 OrElse _PDFPageCount < 1 Then Return
        For Offset As Integer = 1 To _PDFPageCount
            Dim PageNumber As Integer = (_CurrentPageNumber + Offset - 1) Mod _PDFPageCount + 1
            If PageText(PageNumber).IndexOf(SearchText, StringComparison.OrdinalIgnoreCase) >= 0 Then
                _LastPageNumber = _CurrentPageNumber
                _CurrentPageNumber = PageNumber
                DisplayCurrentPage()
                Return
            End If
        Next
        MessageBox.Show("'" + SearchText + "' was not found.", "Search")
    End Sub

    ''' <summary>
    ''' Lets the user pick a PDF file and opens it; Cancel changes nothing.
    ''' </summary>
    Public Sub SelectFile()
        If dlgOpenFile.ShowDialog() = DialogResult.OK Then FileName = dlgOpenFile.FileName
    End Sub

    ''' <summary>
    ''' Runs an outside program and returns what it writes to standard output.
    ''' </summary>
    Private Function RunProgram(ByVal Program As String, ByVal Arguments As String) As String
        Dim Info As New ProcessStartInfo(Program, Arguments)
        Info.UseShellExecute = False
        Info.CreateNoWindow = True
        Info.RedirectStandardOutput = True
        Info.StandardOutputEncoding = System.Text.Encoding.UTF8
        Using Proc As Process = Process.Start(Info)
            Dim Output As String = Proc.StandardOutput.ReadToEnd()
            Proc.WaitForExit()
            Return Output
        End Using
    End Function

End Class
