' Runs Ghostscript in-process through its native C API, declared here with P/Invoke. Run creates
' an instance, routes its stdin, stdout and stderr to managed callbacks, and runs it with fixed
' leading switches plus the caller's arguments. It then exits and deletes the instance and throws
' if the run returned a negative code, including whatever text Ghostscript printed. GS_Revision
' mirrors the native revision record, which holds string pointers, and GhostScriptRevision holds
' the same data as managed strings.
Imports System.Runtime.InteropServices
Imports System.Drawing

Namespace ConvertPDF
#Region "Native structure"
    ''' <summary>
    ''' Sequential layout keeps the fields in declared order so the structure matches the native
    ''' record field by field; the two IntPtr fields point to native strings, not managed ones.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Friend Structure GS_Revision
        Public strProduct As IntPtr
        Public strCopyright As IntPtr
        Public intRevision As Integer
        Public intRevisionDate As Integer
    End Structure
#End Region
#Region "Structure"

    Public Structure GhostScriptRevision
        Public ProductInformation As String
        Public CopyrightInformations As String
        Public intRevision As Integer
        Public intRevisionDate As Integer
    End Structure
#End Region
#Region "Delegate"
    ''' <summary>
    ''' Matches Ghostscript's stdio callback: strptr points to a buffer of count bytes, and the
    ''' return value is the number of bytes handled.
    ''' </summary>
    Public Delegate Function StdioCallBack(ByVal handle As IntPtr, ByVal strptr As IntPtr, ByVal count As Integer) As Integer
#End Region
#Region "API"
    ''' <summary>
    ''' Ghostscript's API, declared under the Windows DLL's name; App.config maps that name to the
    ''' platform's library for Mono.
    ''' </summary>
    Friend Module GhostScript
        <DllImport("gsdll64.dll")> _
        Private Function gsapi_new_instance(ByRef pinstance As IntPtr, ByVal caller_handle As IntPtr) As Integer
        End Function

        <DllImport("gsdll64.dll")> _
        Private Function gsapi_set_stdio(ByVal instance As IntPtr, ByVal stdin_fn As StdioCallBack, ByVal stdout_fn As StdioCallBack, ByVal stderr_fn As StdioCallBack) As Integer
        End Function

        <DllImport("gsdll64.dll")> _
        Private Function gsapi_init_with_args(ByVal instance As IntPtr, ByVal argc As Integer, <MarshalAs(UnmanagedType.LPArray, ArraySubType:=UnmanagedType.LPStr)> ByVal argv() As String) As Integer
        End Function

        <DllImport("gsdll64.dll")> _
        Private Function gsapi_exit(ByVal instance As IntPtr) As Integer
        End Function

        <DllImport("gsdll64.dll")> _
        Private Sub gsapi_delete_instance(ByVal instance As IntPtr)
        End Sub

        ''' <summary>
        ''' Runs Ghostscript quietly in batch mode with the given arguments. Its messages come
        ''' through StdioCallBack and are thrown with the error when it fails; device output goes
        ''' to the OutputFile, since the callbacks never carry it.
        ''' </summary>
        Friend Sub Run(ByVal Arguments() As String)
            Dim Messages As New System.Text.StringBuilder
            ' Returning 0 reports that no input is available, so Ghostscript never reads from
            ' standard input.
            Dim StdIn As StdioCallBack = Function(handle, strptr, count) 0
            Dim StdOut As StdioCallBack = Function(handle, strptr, count)
                                              ' stdout and stderr both use this callback, so
                                              ' Messages collects both streams in the order they
                                              ' arrive.
                                              Messages.Append(Marshal.PtrToStringAnsi(strptr, count))
                                              ' Returning the full count tells Ghostscript the
                                              ' whole buffer was consumed.
                                              Return count
                                          End Function
            ' "gs" fills argv[0], which Ghostscript takes as the program name; -dNOPAUSE and
            ' -dBATCH let it run without prompts and exit when done.
            Dim Args As New List(Of String)({"gs", "-q", "-dNOPAUSE", "-dBATCH", "-dSAFER"})
            Args.AddRange(Arguments)
            Dim Instance As IntPtr = IntPtr.Zero
            ' A negative code means no instance was created, so the method throws before the Try
            ' and there is nothing to delete.
            Dim Code As Integer = gsapi_new_instance(Instance, IntPtr.Zero)
            If Code < 0 Then Throw New Exception("Ghostscript could not start: " & Code)
            Try
                gsapi_set_stdio(Instance, StdIn, StdOut, StdOut)
                ' Code is kept rather than thrown at once, so the instance is exited and deleted
                ' before the error is raised.
                Code = gsapi_init_with_args(Instance, Args.Count, Args.ToArray())
                gsapi_exit(Instance)
            Finally
                gsapi_delete_instance(Instance)
            End Try
            ' The delegates are handed to native code as function pointers, and these calls keep
            ' them from being collected while Ghostscript can still call them.
            GC.KeepAlive(StdIn)
            GC.KeepAlive(StdOut)
            If Code < 0 Then Throw New Exception("Ghostscript failed: " & Code & " " & Messages.ToString())
        End Sub
    End Module
#End Region
End Namespace
