Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Starts the viewer as main does, on a three-page PDF made with Ghostscript: pages red, green and
''' blue holding "alpha", "bravo" and "charlie", named destinations First, Second and Third, and the
''' outline Two (page 2) holding Three (page 3), then One (the named destination First).
''' </summary>
Friend Module Viewer
    Private Const DocPostScript As String = "%!PS" & vbLf &
        "<< /PageSize [612 792] >> setpagedevice /Helvetica findfont 48 scalefont setfont" & vbLf &
        "/pg { setrgbcolor 0 0 612 792 rectfill 0 setgray 72 600 moveto show showpage } def" & vbLf &
        "[ /Dest /First /View [/XYZ 0 792 null] /DEST pdfmark (alpha) 1 0 0 pg" & vbLf &
        "[ /Dest /Second /View [/XYZ 0 792 null] /DEST pdfmark (bravo) 0 1 0 pg" & vbLf &
        "[ /Dest /Third /View [/XYZ 0 792 null] /DEST pdfmark (charlie) 0 0 1 pg" & vbLf &
        "[ /Count 1 /Page 2 /View [/XYZ 0 700 null] /Title (Two) /OUT pdfmark" & vbLf &
        "[ /Page 3 /View [/XYZ 0 792 null] /Title (Three) /OUT pdfmark" & vbLf &
        "[ /Dest /First /Title (One) /OUT pdfmark" & vbLf

    Private _Folder As String

    ''' <summary>
    ''' A new empty folder with a lowercase path, since the program lowercases every value.
    ''' </summary>
    Friend Function NewFolder() As String
        NewFolder = Path.Combine(Path.GetTempPath(), "peldador" + Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(NewFolder)
    End Function

    ''' <summary>
    ''' The folder of doc.pdf, made on first use.
    ''' </summary>
    Friend Function Folder() As String
        If _Folder Is Nothing Then
            _Folder = NewFolder()
            File.WriteAllText(Path.Combine(_Folder, "doc.ps"), DocPostScript)
            Dim Info As New ProcessStartInfo("gs", "-q -sDEVICE=pdfwrite -o doc.pdf doc.ps")
            Info.WorkingDirectory = _Folder
            Info.UseShellExecute = False
            Process.Start(Info).WaitForExit()
        End If
        Return _Folder
    End Function

    Friend Function DocCommand(ByVal More As String) As String
        Return "cmd=pdfview;filefrompath=" + Folder() + ";filefrom=doc.pdf" + More
    End Function

    ''' <summary>
    ''' Loads the command line into _ProcessParms as main does.
    ''' </summary>
    Friend Sub LoadCommand(ByVal CommandLine As String)
        EntryPoint._CommandLineDictionary = EntryPoint.ParseCommandLine(CommandLine)
        EntryPoint._ProcessParms = New Dictionary(Of String, String)
        EntryPoint.LoadIncomingCommand()
    End Sub

    ''' <summary>
    ''' Loads the command line as main does and shows a new viewer with it.
    ''' </summary>
    Friend Function Open(ByVal CommandLine As String) As frmPDFViewer
        LoadCommand(CommandLine)
        Open = New frmPDFViewer
        Open.Show()
        Application.DoEvents()
    End Function

    ''' <summary>
    ''' Raises KeyUp on the form, as the form gets a key released before its controls.
    ''' </summary>
    Friend Sub PressKey(ByVal Form As Form, ByVal Key As Keys)
        GetType(Control).GetMethod("OnKeyUp", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(Form, New Object() {New KeyEventArgs(Key)})
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' The page drawn in the viewer, told by its colour: red 1, green 2, blue 3.
    ''' </summary>
    Friend Function PageShown(ByVal Form As frmPDFViewer) As Integer
        Dim Page As Bitmap = Form.QSSNETPDFView1.picPage.Image
        Dim Pixel As Color = Page.GetPixel(Page.Width \ 2, Page.Height \ 2)
        If Pixel.R > 128 Then Return 1
        If Pixel.G > 128 Then Return 2
        If Pixel.B > 128 Then Return 3
        Return 0
    End Function

    ''' <summary>
    ''' Starts PeldaDor.exe as a user does, waits until the log in LogFolder holds Rows rows, then
    ''' ends the program and returns the log.
    ''' </summary>
    Friend Function StartProgram(ByVal CommandLine As String, ByVal LogFolder As String, ByVal Rows As Integer) As System.Data.DataTable
        Dim Info As New ProcessStartInfo("mono", """" + GetType(PDFViewer).Assembly.Location + """ """ + CommandLine + """")
        Info.UseShellExecute = False
        Dim Program As Process = Process.Start(Info)
        Try
            For Waited As Integer = 0 To 60
                Threading.Thread.Sleep(500)
                Dim Log As New LogFile
                Log.SetupFile(Path.Combine(LogFolder, "qssnetutl_log.xml"))
                If Log.Data.Rows.Count >= Rows Then Return Log.Data
            Next
            Throw New TimeoutException("No log row from: " + CommandLine)
        Finally
            If Not Program.HasExited Then Program.Kill()
            Program.WaitForExit()
        End Try
    End Function
End Module
