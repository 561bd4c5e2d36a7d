' Starts a command-line utility that turns its arguments into a settings dictionary, logs the
' request and then opens the viewer form. main joins the arguments, ParseCommandLine splits them
' into lowercase key/value pairs, LoadIncomingCommand fills _ProcessParms with defaults and
' overrides, and ProcessIncomingCommand checks the command, writes one log row and releases
' _LogFile. All of these share state through the module-level fields, so the call order in main
' must stay as it is. SendErrorToTELTANOR reads an exception report file named by "filefrom",
' pulls labelled values out of it, sends them URL-encoded in a GET request and then deletes the
' file.
Imports System.IO


Module EntryPoint
    ''' <summary>
    ''' Holds the parsed arguments. main replaces it with the result of ParseCommandLine, and
    ''' LoadIncomingCommand reads it only for keys it already knows.
    ''' </summary>
    Friend _CommandLineDictionary As New Dictionary(Of String, String)
    ''' <summary>
    ''' Every line SendErrorToTELTANOR reads from the report is trimmed and appended here with a
    ''' CRLF, including lines that are left out of the numbered listing.
    ''' </summary>
    Friend _FullFileInfo As String

    Friend _LogFile As New LogFile
    Friend _mainForm As New frmPDFViewer
    ''' <summary>
    ''' Every key the module uses is added here by LoadIncomingCommand, so indexing it with a known
    ''' key relies on that method having run first.
    ''' </summary>
    Friend _ProcessParms As New Dictionary(Of String, String)

    ''' <summary>
    ''' The URL-encoded, pipe-joined report is appended directly after the trailing "|" to form the
    ''' request URL.
    ''' </summary>
    Friend ReadOnly _REQUESTURL As String = "http://errors.example/cgi-bin/errorpost.cgi?Exception+Report|"

    ''' <summary>
    ''' Windows Forms needs a single-threaded apartment on the thread that runs Application.Run.
    ''' </summary>
    <STAThread>
    Public Sub main(ByVal cmdArgs() As String)

        ' The arguments are joined with spaces and then split on ";" and "=", so both
        ' "cmd=pdfview;filefrom=a.pdf" and "cmd=pdfview; filefrom=a.pdf" give the keys cmd and
        ' filefrom. An exception from parsing is not caught here, so the form never opens.
        _CommandLineDictionary = ParseCommandLine(Join(cmdArgs, " "), ";", "=")
        LoadIncomingCommand()
        ProcessIncomingCommand()

        ' The form was already built when the module was initialised; this call blocks until it
        ' closes.
        Application.Run(_mainForm)
    End Sub

    ''' <summary>
    ''' Returns True when at least one process has this name, which Process.GetProcessesByName
    ''' expects without the ".exe" extension. Any exception during the lookup is reported as False.
    ''' </summary>
    Private Function CheckIfRunning(ByVal sProcessName As String) As Boolean
        Try
            If Process.GetProcessesByName(sProcessName).Length > 0 Then
                Return True
            End If
            Return False
        Catch ex As Exception
            Return False
        End Try

    End Function

    ''' <summary>
    ''' Adds ErrorText to the "infoerror" list with "|" between entries, so "a" followed by "b"
    ''' becomes "a|b". If LoadIncomingCommand has not created the key yet, the index throws
    ''' KeyNotFoundException.
    ''' </summary>
    Friend Sub AddError(ByVal ErrorText As String)
        If _ProcessParms("infoerror").Length > 0 Then
            _ProcessParms("infoerror") = _ProcessParms("infoerror") + "|" + ErrorText
        Else
            _ProcessParms("infoerror") = ErrorText
        End If
    End Sub

    ''' <summary>
    ''' Load the _ProcessParms using Dictionary.
    ''' </summary>
    Friend Sub LoadIncomingCommand()
        ' Every key is added with a default before any argument is read, so later lookups never
        ' miss. A second call would throw on the first Add, and the empty Catch would then skip
        ' all of the overrides.
        Try

            _ProcessParms.Add("printername", "")
            _ProcessParms.Add("printfileraw", "")
            _ProcessParms.Add("infoerror", "")
            _ProcessParms.Add("displayseconds", "")
            _ProcessParms.Add("cmd", "none")
            _ProcessParms.Add("filefromtype", "")
            _ProcessParms.Add("filefrom", "")
            _ProcessParms.Add("filefrompath", "")
            _ProcessParms.Add("filetotype", "")
            _ProcessParms.Add("fileto", "")
            _ProcessParms.Add("filetopath", "")
            ' The log folder defaults to the lowercased application folder when no "logpath"
            ' argument is given.
            _ProcessParms.Add("logpath", Application.StartupPath.ToLower)
            _ProcessParms.Add("ftpusername", "")
            _ProcessParms.Add("ftppw", "")
            _ProcessParms.Add("ftphost", "")
            _ProcessParms.Add("ftpport", "21")
            _ProcessParms.Add("infodesc", "")
            _ProcessParms.Add("wordorient", "")
            _ProcessParms.Add("wordfontname", "")
            _ProcessParms.Add("wordfontsize", "")

            ' Each known key is copied from the arguments and lowercased, secrets and paths
            ' included. Keys the list does not name are ignored.
            If _CommandLineDictionary.ContainsKey("printername") Then _ProcessParms("printername") = _CommandLineDictionary("printername").ToLower
            If _CommandLineDictionary.ContainsKey("infoerror") Then _ProcessParms("infoerror") = _CommandLineDictionary("infoerror").ToLower
            If _CommandLineDictionary.ContainsKey("displayseconds") Then _ProcessParms("displayseconds") = _CommandLineDictionary("displayseconds").ToLower
            If _CommandLineDictionary.ContainsKey("cmd") Then _ProcessParms("cmd") = _CommandLineDictionary("cmd").ToLower
            If _CommandLineDictionary.ContainsKey("filefromtype") Then _ProcessParms("filefromtype") = _CommandLineDictionary("filefromtype").ToLower
            If _CommandLineDictionary.ContainsKey("filefrom") Then _ProcessParms("filefrom") = _CommandLineDictionary("filefrom").ToLower
            If _CommandLineDictionary.ContainsKey("filefrompath") Then _ProcessParms("filefrompath") = _CommandLineDictionary("filefrompath").ToLower
            If _CommandLineDictionary.ContainsKey("filetotype") Then _ProcessParms("filetotype") = _CommandLineDictionary("filetotype").ToLower
            If _CommandLineDictionary.ContainsKey("fileto") Then _ProcessParms("fileto") = _CommandLineDictionary("fileto").ToLower
            If _CommandLineDictionary.ContainsKey("filetopath") Then _ProcessParms("filetopath") = _CommandLineDictionary("filetopath").ToLower
            If _CommandLineDictionary.ContainsKey("logpath") Then _ProcessParms("logpath") = _CommandLineDictionary("logpath").ToLower
            If _CommandLineDictionary.ContainsKey("ftpusername") Then _ProcessParms("ftpusername") = _CommandLineDictionary("ftpusername").ToLower
            If _CommandLineDictionary.ContainsKey("ftppw") Then _ProcessParms("ftppw") = _CommandLineDictionary("ftppw").ToLower
            If _CommandLineDictionary.ContainsKey("ftphost") Then _ProcessParms("ftphost") = _CommandLineDictionary("ftphost").ToLower
            If _CommandLineDictionary.ContainsKey("ftpport") Then _ProcessParms("ftpport") = _CommandLineDictionary("ftpport").ToLower
            If _CommandLineDictionary.ContainsKey("infodesc") Then _ProcessParms("infodesc") = _CommandLineDictionary("infodesc").ToLower
            If _CommandLineDictionary.ContainsKey("wordorient") Then _ProcessParms("wordorient") = _CommandLineDictionary("wordorient").ToLower
            If _CommandLineDictionary.ContainsKey("wordfontname") Then _ProcessParms("wordfontname") = _CommandLineDictionary("wordfontname").ToLower
            If _CommandLineDictionary.ContainsKey("wordfontsize") Then _ProcessParms("wordfontsize") = _CommandLineDictionary("wordfontsize").ToLower

            ' The three folder values get a trailing backslash so that file names can be appended
            ' directly; for example "c:\out" becomes "c:\out\". Empty values are left empty.
            If _ProcessParms("filefrompath").Length > 0 AndAlso Not _ProcessParms("filefrompath").EndsWith("\") Then _ProcessParms("filefrompath") += "\"
            If _ProcessParms("filetopath").Length > 0 AndAlso Not _ProcessParms("filetopath").EndsWith("\") Then _ProcessParms("filetopath") += "\"
            If _ProcessParms("logpath").Length > 0 AndAlso Not _ProcessParms("logpath").EndsWith("\") Then _ProcessParms("logpath") += "\"

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Processes the info in the parms dictionary
    ''' </summary>
    Friend Sub ProcessIncomingCommand()
        ' Relies on "logpath" ending with "\" from LoadIncomingCommand, so the log is written as
        ' <logpath>qssnetutl_log.xml.
        _LogFile.SetupFile(_ProcessParms("logpath").ToLower + "qssnetutl_log.xml")
        ' "displaymessage" is accepted without checks. "pdfview" needs a non-blank "filefrom", and
        ' any other value, including the default "none", is recorded as an error.
        Select Case _ProcessParms("cmd")
            Case "displaymessage"
            Case "pdfview"
                If _ProcessParms("filefrom").Trim.Length < 1 Then
                    AddError("Error: No 'from' file parameter found.  See log file: " + _ProcessParms("logpath") + "QSSNETUTL_log.xml")
                End If
            Case Else
                AddError("Error: No/Invalid Command(cmd) parameter found: " + _ProcessParms("cmd") + ".  See log file: " + _ProcessParms("logpath") + "QSSNETUTL_log.xml")
        End Select

        ' One row is logged for every run, whether or not it is valid. The FTP password is written
        ' as eight asterisks when it is set and as empty otherwise.
        _LogFile.AddRow(_ProcessParms("cmd"), _ProcessParms("filefromtype"), _ProcessParms("filefrom"), _ProcessParms("filefrompath"), _
                        _ProcessParms("filetotype"), _ProcessParms("fileto"), _ProcessParms("filetopath"), _ProcessParms("logpath"), _
                        _ProcessParms("ftpusername"), If(_ProcessParms("ftppw").Length > 0, "********", ""), _ProcessParms("ftphost"), _ProcessParms("ftpport"), _
                        _ProcessParms("infodesc"), _ProcessParms("infoerror"), _ProcessParms("displayseconds"), _
                        _ProcessParms("printername"))

        _LogFile.WriteFile()
        ' From here on _LogFile is Nothing, so any logging through it must happen before this
        ' method returns or assign a new LogFile first.
        _LogFile = Nothing

    End Sub

    ''' <summary>
    ''' Parses the command line into key value pairs, return a dictionary
    ''' </summary>
    ''' <param name="CommandLine">The command line</param>
    ''' <param name="SetDelimiter">The delimiter seperating the command sets.
    ''' The default is ;</param>
    ''' <param name="ParmDelimiter">The delimiter seperating the parameter names and values.
    ''' The default is =</param>
    ''' <returns>The string key value pairs in a Dictionary.</returns>
    Friend Function ParseCommandLine(ByVal CommandLine As String, Optional ByVal SetDelimiter As String = ";", Optional ByVal ParmDelimiter As String = "=") As Dictionary(Of String, String)
        ' Example: "Cmd=PDFView;File=A.pdf;;x" gives cmd→pdfview and file→a.pdf. The empty set and
        ' "x" each split to a single element and are skipped.
        Dim CCDictionary As New Dictionary(Of String, String)
        Try
            Dim CCParmArray() As String
            For Each cmdset As String In Split(Trim(CommandLine), SetDelimiter)
                Try
                    ' Only the whole set is trimmed, so spaces around "=" stay in the key and
                    ' value, and text after a second "=" is dropped; "a=b=c" gives a→b.
                    CCParmArray = Split(Trim(cmdset), ParmDelimiter)
                    If CCParmArray.GetUpperBound(0) > 0 AndAlso (CCParmArray(0).Length > 0 And CCParmArray(1).Length > 0) Then
                        ' A repeated key makes Add throw, which reaches the caller wrapped twice
                        ' as "Error parsing the command line Set: Error parsing the command parms:
                        ' ...".
                        CCDictionary.Add(CCParmArray(0).ToLower, CCParmArray(1).ToLower)
                    End If
                Catch ex As Exception
                    Throw New Exception("Error parsing the command parms: " + ex.Message)
                End Try
            Next
        Catch ex As Exception
            Throw New Exception("Error parsing the command line Set: " + ex.Message)
        End Try
        Return CCDictionary
    End Function

    ''' <summary>
    '''  Sends the exception report named in the 'from' file parameter to the error service.
    ''' </summary>
    Private Function SendErrorToTELTANOR() As Boolean
        Try

            ' The report path is the lowercased "filefrom" value. The variables below hold
            ' placeholder text that is sent as-is when the report has no matching line.
            Dim ExceptionFilename As String = _ProcessParms("filefrom")
            Dim AppName As String = "Unk"
            Dim AppModule As String = "AN"
            Dim AppProcedure As String = "FP"
            Dim USERNAME As String = "GU"
            Dim SITE As String = ""
            Dim SERVER As String = "SV"
            Dim PORT As String = "PO"
            ' "T" and "D" give the long time and long date patterns of the current culture. DATE
            ' is bracketed because it is a keyword.
            Dim TIME As String = String.Format("{0:T}", Now())
            Dim [DATE] As String = String.Format("{0:D}", Now())
            Dim MODULELOC As String = "CN"
            Dim PROCLOC As String = "FUNC"
            Dim VSVER As String = "ver"
            Dim CID As String = "CID"
            Dim MESSAGE As String = "em"
            Dim COMPUTERNAME As String = "none"
            Dim HARDDRIVE As String = "none"
            Dim YEAR As String = "yr"
            Dim WINVER As String = "wv"

            If File.Exists(ExceptionFilename) Then
                Dim CodeInfo As String = ""
                Dim sr As StreamReader = File.OpenText(ExceptionFilename)
                Dim s As String = sr.ReadLine()
                _FullFileInfo = ""
                ' On an empty file s is Nothing here: the reader is closed and nothing is sent.
                If s Is Nothing Then
                    sr.Close()
                    Return False
                End If
                _FullFileInfo += s.Trim + vbCrLf
                ' Lines are numbered into CodeInfo only while FileCurListing is True. Because the
                ' flags are updated after a line is read but before it is listed, a "Debug Kernel"
                ' line is left out and a "User Said" line is included.
                Dim FileCurListing As Boolean = True
                Dim counter As Integer = 0
                ' Stops at end of file or at the "Finished User info" line; that line goes into
                ' _FullFileInfo but not into the listing.
                Do Until s Is Nothing OrElse s.Contains("Finished User info")
                    Try
                        If FileCurListing Then
                            counter += 1
                            CodeInfo += "Ln" + counter.ToString.Trim + ": " + s + vbCrLf
                        End If
                        s = sr.ReadLine()
                        ' At end of file s is Nothing and s.Trim throws. The inner Catch absorbs
                        ' this, and the loop condition then ends the loop.
                        _FullFileInfo += s.Trim + vbCrLf

                        If s.Contains("Debug Kernel") Then FileCurListing = False
                        If s.Contains("User Said") Then FileCurListing = True
                        If s.Contains("strCID") Then
                            Try
                                ' Skips the 6-character label plus one separator and takes two
                                ' characters, so "strCID=XY" gives "XY". If fewer characters
                                ' remain, CID keeps its placeholder.
                                CID = s.Substring((s.IndexOf("strCID") + 7), 2)
                            Catch ex As Exception
                            End Try
                        End If

                        If s.Contains("strPort") Then PORT = s
                        If s.Contains("strServer") Then SERVER = s
                        If s.Contains("strUserName") Then
                            Try
                                ' Takes the text between the label plus one separator and the
                                ' line's first "<", so "strUserName=abc<" gives "abc". If "<"
                                ' comes earlier, the negative length throws and the placeholder
                                ' stays.
                                USERNAME = s.Substring((s.IndexOf("strUserName") + 12), (s.IndexOf("<") - s.IndexOf("strUserName") - 12)).Trim
                            Catch ex As Exception
                            End Try
                        End If
                        ' SITE starts from the whole "strUserDiNo" line, and a later "strUserSite"
                        ' line is appended after a backslash. PORT, SERVER and YEAR likewise keep
                        ' the whole line.
                        If s.Contains("strUserDiNo") Then SITE = s
                        If s.Contains("strUserSite") Then SITE += "\" + s
                        If s.Contains("strUserYear") Then YEAR = s
                        If s.Contains("Project Version") Then
                            Try
                                ' Skips the label plus five separator characters, so "Project
                                ' Version  :  1.2" gives "1.2". The Windows Version line is
                                ' handled the same way.
                                VSVER = s.Substring(s.IndexOf("Project Version") + "Project Version".Length + 5)
                            Catch ex As Exception
                            End Try
                        End If
                        If s.Contains("Windows Version") Then
                            Try
                                WINVER = s.Substring(s.IndexOf("Windows Version") + "Windows Version".Length + 5)
                            Catch ex As Exception
                            End Try
                        End If

                        If s.Contains("Procedure     ") Then
                            Try
                                PROCLOC = s.Substring(s.IndexOf("Procedure     ") + "Procedure     ".Length)
                            Catch ex As Exception
                            End Try
                        End If

                        If s.Contains("Module   ") Then
                            Try
                                MODULELOC = s.Substring(s.IndexOf("Module   ") + "Module   ".Length)
                            Catch ex As Exception
                            End Try
                        End If

                        If s.Contains("Source   ") Then
                            Try
                                AppModule = s.Substring(s.IndexOf("Source   ") + "Source   ".Length)
                            Catch ex As Exception
                            End Try
                        End If

                        If s.Contains("Father Process   ") Then
                            Try
                                AppProcedure = s.Substring(s.IndexOf("Father Process   ") + "Father Process   ".Length)
                            Catch ex As Exception
                            End Try
                        End If

                    Catch ex As Exception
                    End Try
                Loop
                sr.Close()
                sr = Nothing
                MESSAGE = CodeInfo

                Try
                    ' The 17 fields are joined with "|" in a fixed order, and procedure and module
                    ' share the second field with a space between them. The receiver depends on
                    ' this order.
                    Dim encMessage As String = URLEncodeMessage((AppName + "|" + AppProcedure + " " + AppModule + "|" + USERNAME + "|" + SITE + "|" + SERVER + "|" + PORT + "|" + TIME + "|" + [DATE] + "|" + MODULELOC + "|" + PROCLOC + "|" + VSVER + "|" + CID + "|" + MESSAGE + "|" + COMPUTERNAME + "|" + HARDDRIVE + "|" + YEAR + "|" + WINVER))

                    Dim request As System.Net.HttpWebRequest
                    Dim response As System.Net.HttpWebResponse = Nothing

                    request = DirectCast(System.Net.WebRequest.Create(_REQUESTURL + encMessage), System.Net.HttpWebRequest)
                    ' HttpWebRequest throws a WebException for error statuses, so those failures
                    ' reach the Catch below, while other non-OK statuses take the Else branch.
                    response = DirectCast(request.GetResponse(), System.Net.HttpWebResponse)
                    If response.StatusCode = System.Net.HttpStatusCode.OK Then
                        ' On success the description column records the app and module with
                        ' "Message Sent", and the numbered listing goes in the error column. The
                        ' function's return value becomes True.
                        _LogFile.AddRow(_ProcessParms("cmd"), _ProcessParms("filefromtype"), _ProcessParms("filefrom"), _ProcessParms("filefrompath"), _
                        _ProcessParms("filetotype"), _ProcessParms("fileto"), _ProcessParms("filetopath"), _ProcessParms("logpath"), _
                        _ProcessParms("ftpusername"), If(_ProcessParms("ftppw").Length > 0, "********", ""), _ProcessParms("ftphost"), _ProcessParms("ftpport"), _
                        "App:" + AppModule + "  Mod:" + MODULELOC + "Message Sent", MESSAGE, _ProcessParms("displayseconds"), _
                        _ProcessParms("printername"))
                        SendErrorToTELTANOR = True
                    Else
                        _LogFile.AddRow(_ProcessParms("cmd"), _ProcessParms("filefromtype"), _ProcessParms("filefrom"), _ProcessParms("filefrompath"), _
                        _ProcessParms("filetotype"), _ProcessParms("fileto"), _ProcessParms("filetopath"), _ProcessParms("logpath"), _
                        _ProcessParms("ftpusername"), If(_ProcessParms("ftppw").Length > 0, "********", ""), _ProcessParms("ftphost"), _ProcessParms("ftpport"), _
                        "App:" + AppModule + "  Mod:" + MODULELOC + "Send fail", MESSAGE, _ProcessParms("displayseconds"), _
                        _ProcessParms("printername"))
                    End If
                    ' Closing the response releases its connection.
                    response.Close()

                Catch ex As Exception
                    ' Failures while building or sending the request are logged as "Send fail",
                    ' and the report file is still deleted afterwards.
                    _LogFile.AddRow(_ProcessParms("cmd"), _ProcessParms("filefromtype"), _ProcessParms("filefrom"), _ProcessParms("filefrompath"), _
                         _ProcessParms("filetotype"), _ProcessParms("fileto"), _ProcessParms("filetopath"), _ProcessParms("logpath"), _
                         _ProcessParms("ftpusername"), If(_ProcessParms("ftppw").Length > 0, "********", ""), _ProcessParms("ftphost"), _ProcessParms("ftpport"), _
                         "App:" + AppModule + "  Mod:" + MODULELOC + "Send fail", MESSAGE, _ProcessParms("displayseconds"), _
                         _ProcessParms("printername"))
                End Try

            Else
                ' A missing report file returns False without logging or deleting anything.
                Return False
            End If
            Try
                ' The report is removed after any send attempt, successful or not, and a failed
                ' delete is ignored.
                File.Delete(ExceptionFilename)
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Function

    Private Function URLEncodeMessage(ByVal msg As String) As String
        ' Encodes an URL so that it can be passed over the Internet.
        Try
            ' HttpUtility.UrlEncode turns spaces into "+" and other reserved characters into %xx,
            ' so "a b|c" becomes "a+b%7cc". The result is Nothing if encoding throws.
            Return System.Web.HttpUtility.UrlEncode(msg)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    Private Function URLDecodeMessage(ByVal urlMsg As String) As String
        ' Decodes an URL that was encoded using the URLEncode method.
        Try
            ' Reverses URLEncodeMessage, so "a+b%7cc" becomes "a b|c", and returns Nothing if
            ' decoding throws.
            Return System.Web.HttpUtility.UrlDecode(urlMsg)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

End Module
