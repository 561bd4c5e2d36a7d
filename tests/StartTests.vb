''' <summary>
''' The start's log row, the window's bounds and Exit.
''' </summary>
Public Class StartTests

    <Fact>
    Public Sub EachStartAppendsALogRowWithThePasswordHidden()
        ' A fresh folder starts with no log, so the row counts below come from these two starts
        ' only.
        Dim LogFolder As String = NewFolder()
        Dim CommandLine As String = DocCommand(";logpath=" + LogFolder + ";ftpusername=Reader;ftppw=Secret")
        ' StartProgram waits for 1 row, then for 2 rows. This shows that each start appends
        ' exactly one row.
        StartProgram(CommandLine, LogFolder, 1)
        Dim Log = StartProgram(CommandLine, LogFolder, 2)

        Assert.Equal(2, Log.Rows.Count)
        Dim Row = Log.Rows(1)
        Assert.Equal(2, Row("Line"))
        Assert.Equal("pdfview", Row("cmd"))
        Assert.Equal("doc.pdf", Row("filefrom"))
        ' The user name comes back in lower case because the program lowercases every value.
        Assert.Equal("reader", Row("ftpusername"))
        ' The password is stored only as asterisks.
        Assert.Equal("********", Row("ftppw"))
        Assert.Equal("", Row("infoerror"))
    End Sub

    <Fact>
    Public Sub AMissingFileOrAnUnknownCommandLogsItsError()
        Dim LogFolder As String = NewFolder()
        ' A pdfview command with no filefrom value, then an unknown cmd value, each write an error
        ' row.
        StartProgram("cmd=pdfview;logpath=" + LogFolder, LogFolder, 1)
        Dim Log = StartProgram("cmd=nothing;logpath=" + LogFolder, LogFolder, 2)

        Assert.StartsWith("Error: No 'from' file parameter found.", Log.Rows(0)("infoerror"))
        Assert.StartsWith("Error: No/Invalid Command(cmd) parameter found: nothing.", Log.Rows(1)("infoerror"))
    End Sub

    <Fact>
    Public Sub AnOlderLogGetsTheNewColumns()
        Dim LogFolder As String = NewFolder()
        ' This builds a log in an older shape, with two columns removed, so the next start has to
        ' add them back.
        Dim Old As New LogFile
        Old.SetupFile(Path.Combine(LogFolder, "qssnetutl_log.xml"))
        Old.AddRow("pdfview", "", "old.pdf", "", "", "", "", "", "", "", "", "", "", "", "", "")
        Old.Data.Columns.Remove("displayseconds")
        Old.Data.Columns.Remove("printername")
        Old.WriteFile()

        ' The command gives values for both removed columns, so the new row must be able to hold
        ' them.
        Dim Log = StartProgram("cmd=displaymessage;logpath=" + LogFolder + ";displayseconds=5;printername=lp", LogFolder, 2)

        ' The row from the older log survives the upgrade.
        Assert.Equal("old.pdf", Log.Rows(0)("filefrom"))
        Assert.Equal("", Log.Rows(1)("infoerror"))
        Assert.Equal("5", Log.Rows(1)("displayseconds"))
        Assert.Equal("lp", Log.Rows(1)("printername"))
    End Sub

    <Fact>
    Public Sub ALogThatCannotBeReadIsKeptAsItIs()
        Dim LogName As String = Path.Combine(NewFolder(), "qssnetutl_log.xml")
        ' Truncated XML that cannot be read as a DataSet.
        Dim Damaged As String = "<DataSet><Data><cmd>pdfview</cmd><filefrom>old.pdf"
        File.WriteAllText(LogName, Damaged)
        ' This runs in this process rather than through StartProgram, with a new LogFile given to
        ' EntryPoint.
        LoadCommand("cmd=displaymessage;logpath=" + Path.GetDirectoryName(LogName))
        EntryPoint._LogFile = New LogFile
        EntryPoint.ProcessIncomingCommand()

        ' The damaged file must come out byte for byte the same, not replaced by a new log.
        Assert.Equal(Damaged, File.ReadAllText(LogName))
    End Sub

    <Fact>
    Public Sub ClosingSavesTheBoundsThatTheNextStartRestores()
        ' The bounds are saved before the form opens, because the form reads them when it starts.
        Dim Settings = Global.PeldaDor.My.MySettings.Default
        Settings.frmPDFViewerLeft = 40
        Settings.frmPDFViewerTop = 30
        Settings.frmPDFViewerWidth = 900
        Settings.frmPDFViewerHeight = 650
        Settings.Save()
        Dim Form = Open("cmd=pdfview")
        Assert.Equal(New Rectangle(40, 30, 900, 650), Form.Bounds)

        ' Reload rereads the stored settings, which proves that Close wrote the new bounds and did
        ' not only keep them in memory.
        Form.SetBounds(60, 50, 880, 640)
        Form.Close()
        Settings.Reload()

        Assert.Equal({60, 50, 880, 640}, {Settings.frmPDFViewerLeft, Settings.frmPDFViewerTop, Settings.frmPDFViewerWidth, Settings.frmPDFViewerHeight})
    End Sub

    <Fact>
    Public Sub BoundsPastTheScreenArePulledBack()
        Dim Settings = Global.PeldaDor.My.MySettings.Default
        ' Left and width go past the screen and top goes above it. The form must move its left and
        ' top into the working area and cut its width to the area's width, while the height of 650
        ' is kept.
        Settings.frmPDFViewerLeft = 5000
        Settings.frmPDFViewerTop = -200
        Settings.frmPDFViewerWidth = 5000
        Settings.frmPDFViewerHeight = 650
        Dim Form = Open("cmd=pdfview")
        Dim Area As Rectangle = Screen.PrimaryScreen.WorkingArea
        Try
            Assert.Equal(New Rectangle(Area.Left, Area.Top, Area.Width, 650), Form.Bounds)
        Finally
            Form.Close()
        End Try
    End Sub

    <Fact>
    Public Sub CtrlXClosesTheViewer()
        Dim Form = Open("cmd=pdfview")
        ' Ctrl+X disposes the form, so no Finally is needed to close it.
        PressKey(Form, Keys.Control Or Keys.X)
        Assert.True(Form.IsDisposed)
    End Sub

End Class
