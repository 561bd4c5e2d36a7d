Imports System.Runtime.InteropServices
Imports System.Drawing

Namespace ConvertPDF
#Region "Struktur"
    ''' <summary>
    ''' Sequential layout keeps the field order for native marshalling. The two IntPtr fields point
    ''' to native strings.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)> _
    Friend Structure GS_Revision
        Public strProduct As IntPtr
        Public strCopyright As IntPtr
        Public intRevision As Integer
        Public intRevisionDate As Integer
    End Structure
#End Region
#Region "Enumeration"

    Public Structure GhostScriptRevision
        Public ProductInformation As String
        Public CopyrightInformations As String
        Public intRevision As Integer
        Public intRevisionDate As Integer
    End Structure
#End Region
#Region "Delegate"
    ''' <summary>
    ''' The count argument gives the length of the buffer at strptr.
    ''' </summary>
    Public Delegate Function StdioCallBack(ByVal handle As IntPtr, ByVal strptr As IntPtr, ByVal count As Integer) As Integer
#End Region
End Namespace
