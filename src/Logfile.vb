' Keeps a log of operations as rows in one DataTable named "Data" inside a DataSet that is saved
' as XML. SetupFile must run first: it builds the table's schema, ReadFile then replaces the
' DataSet with the saved file's if one exists, and AddNewColumns adds columns that older files
' lack. AddRow appends a numbered, time-stamped row and WriteFile rewrites the whole file from the
' DataSet. A failed read sets _ReadFailed, and every later WriteFile call then returns without
' writing. iTextOutline is a separate plain value structure.
Imports System

Public Class LogFile
    Private _FileName As String = ""

    Public ReadOnly Property FileName() As String
        Get
            Return _FileName
        End Get
    End Property

    ''' <summary>
    ''' Nothing until SetupFile runs; Data and every method dereference it, so calling them first
    ''' throws.
    ''' </summary>
    Private _ds As System.Data.DataSet
    ''' <summary>
    ''' Set only by a failed ReadFile and never cleared, so it blocks every later WriteFile on this
    ''' object.
    ''' </summary>
    Private _ReadFailed As Boolean = False
    Public ReadOnly Property Data() As System.Data.DataTable
        Get
            Return _ds.Tables("Data")
        End Get
    End Property

    ''' <summary>
    ''' The schema built here is the one used when no file exists; when a file is read, the file's
    ''' schema replaces it.
    ''' </summary>
    Public Sub SetupFile(ByVal pFileName As String)
        Dim Dt As System.Data.DataTable

        _FileName = pFileName
        _ds = New System.Data.DataSet

        Dt = New System.Data.DataTable("Data")
        ' Every column is text except logdatetime and Line, so values such as ftpport and
        ' displayseconds are stored as strings.
        Dt.Columns.Add(New System.Data.DataColumn("cmd", System.Type.GetType("System.String")))
        Dt.Columns.Add(New System.Data.DataColumn("filefromtype", System.Type.GetType("System.String")))
        Dt.Columns.Add(New System.Data.DataColumn("filefrom", System.Type.GetType("System.String")))
        Dt.Columns.Add(New System.Data.DataColumn("filefrompath", System.Type.GetType("System.String")))
        Dt.Columns.Add(New System.Data.DataColumn("filetotype", System.Type.GetType("System.String")))
        Dt.Columns.Add(New System.Data.DataColumn("fileto", System.Type.GetType("System.String")))
        Dt.Columns.Add(New System.Data.DataColumn("filetopath", System.Type.GetType("System.String")))
        Dt.Columns.Add(New System.Data.DataColumn("ftpusername", System.Type.GetType("System.String")))
        Dt.Columns.Add(New System.Data.DataColumn("ftppw", System.Type.GetType("System.String")))
        Dt.Columns.Add(New System.Data.DataColumn("ftphost", System.Type.GetType("System.String")))
        Dt.Columns.Add(New System.Data.DataColumn("ftpport", System.Type.GetType("System.String")))
        Dt.Columns.Add(New System.Data.DataColumn("infodesc", System.Type.GetType("System.String")))
        Dt.Columns.Add(New System.Data.DataColumn("infoerror", System.Type.GetType("System.String")))
        Dt.Columns.Add(New System.Data.DataColumn("displayseconds", System.Type.GetType("System.String")))
        Dt.Columns.Add(New System.Data.DataColumn("printername", System.Type.GetType("System.String")))
        Dt.Columns.Add(New System.Data.DataColumn("logpath", System.Type.GetType("System.String")))
        Dt.Columns.Add(New System.Data.DataColumn("logdatetime", System.Type.GetType("System.DateTime")))
        Dt.Columns.Add(New System.Data.DataColumn("Line", System.Type.GetType("System.Int32")))
        _ds.Tables.Add(Dt)

        ' ReadFile needs _FileName and _ds already set, since it opens that path and builds its
        ' serializer from _ds's type.
        ReadFile()
        AddNewColumns()

    End Sub

    ''' <summary>
    ''' Adds displayseconds and printername when a loaded table lacks them, so AddRow can fill them;
    ''' if an Add throws, the exception is swallowed.
    ''' </summary>
    Public Sub AddNewColumns()
        If _ds.Tables("Data").Columns.IndexOf("displayseconds") < 1 Then
            Try
                _ds.Tables("Data").Columns.Add(New System.Data.DataColumn("displayseconds", System.Type.GetType("System.String")))
            Catch ex As Exception

            End Try
        End If

        If _ds.Tables("Data").Columns.IndexOf("printername") < 1 Then
            Try
                _ds.Tables("Data").Columns.Add(New System.Data.DataColumn("printername", System.Type.GetType("System.String")))
            Catch ex As Exception

            End Try
        End If

    End Sub


    ''' <summary>
    ''' Any exception, such as a missing column, is swallowed and the row is simply not added.
    ''' </summary>
    Public Sub AddRow(ByVal pcmd As String, ByVal pfilefromtype As String, ByVal pfilefrom As String, ByVal pfilefrompath As String, ByVal pfiletotype As String, ByVal pfileto As String, ByVal pfiletopath As String, ByVal plogpath As String, ByVal pftpusername As String, ByVal pftppw As String, ByVal pftphost As String, ByVal pftpport As String, ByVal pinfodesc As String, ByVal pinfoerror As String, ByVal pdisplayseconds As String, ByVal pprintername As String)
        Dim dr As System.Data.DataRow
        Try
            dr = _ds.Tables("Data").NewRow
            ' Line is the row count before the insert plus one: with 4 rows the new row gets 5.
            dr("Line") = _ds.Tables("Data").Rows.Count + 1
            dr("cmd") = pcmd
            dr("filefromtype") = pfilefromtype
            dr("filefrom") = pfilefrom
            dr("filefrompath") = pfilefrompath
            dr("filetotype") = pfiletotype
            dr("fileto") = pfileto
            dr("filetopath") = pfiletopath
            dr("logpath") = plogpath
            dr("ftpusername") = pftpusername
            dr("ftppw") = pftppw
            dr("ftphost") = pftphost
            dr("ftpport") = pftpport
            dr("infodesc") = pinfodesc
            dr("infoerror") = pinfoerror
            dr("displayseconds") = pdisplayseconds
            dr("printername") = pprintername

            ' Stamped with the local time when the row is added.
            dr("logdatetime") = Microsoft.VisualBasic.Now
            _ds.Tables("Data").Rows.Add(dr)
        Catch ex As Exception

        End Try
    End Sub

    Public Sub WriteFile()
        Dim sw As IO.StreamWriter = Nothing
        Dim xmlWriter As System.Xml.Serialization.XmlSerializer
        Try
            ' The whole DataSet is written each time, replacing the file's contents, but a file that
            ' ReadFile could not load is kept as it is, so its history is not lost.
            If _ReadFailed Then Exit Sub
            ' This constructor creates the file or overwrites it, so the file holds exactly the
            ' current DataSet.
            sw = New IO.StreamWriter(_FileName)
            xmlWriter = New System.Xml.Serialization.XmlSerializer(_ds.GetType())
            xmlWriter.Serialize(sw, _ds)
            sw.Close()
        Catch ex As Exception
            ' Write errors are swallowed; the writer is closed and the file may be left
            ' incomplete.
            If sw IsNot Nothing Then sw.Close()
        End Try
    End Sub

    Public Sub ReadFile()
        Dim xmlReader As System.Xml.Serialization.XmlSerializer
        Dim fs As System.IO.FileStream = Nothing
        Try
            ' A missing file is not an error: _ds keeps the empty table built by SetupFile.
            If System.IO.File.Exists(_FileName) = True Then
                xmlReader = New System.Xml.Serialization.XmlSerializer(_ds.GetType())
                fs = New IO.FileStream(_FileName, IO.FileMode.Open)
                ' Uses the same serializer type as WriteFile, and the loaded DataSet replaces _ds
                ' wholesale, including its schema.
                _ds = CType(xmlReader.Deserialize(fs), System.Data.DataSet)
                fs.Close()
                AddNewColumns()
            End If
        Catch ex As Exception
            If fs IsNot Nothing Then fs.Close()
            ' Leaves _ds as built by SetupFile and stops WriteFile from overwriting the unreadable
            ' file.
            _ReadFailed = True
        End Try
    End Sub
End Class

''' <summary>
''' Plain value holder for one outline entry; all fields are strings except Position, a
''' System.Drawing.Point.
''' </summary>
Public Structure iTextOutline
    Public Title As String
    Public Action As String
    Public Page As String
    Public Named As String
    Public Position As System.Drawing.Point
End Structure
