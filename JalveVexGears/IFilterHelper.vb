Imports System.IO
Imports System.Runtime.InteropServices.ComTypes
Imports System.Text
Imports Microsoft.Win32

''' <summary>
''' Gets the text out of documents through the IFilters registered in HKEY_CLASSES_ROOT.
''' </summary>
Public Class IFilterHelper
    ''' <summary>
    ''' Returns Nothing when FilterId finds no filter for the extension. Otherwise it builds the
    ''' filter from the ProgID under its CLSID, loads the file through IPersistFile, and only then
    ''' calls Init, which must come before any GetChunk.
    ''' </summary>
    Public Shared Function GetText(ByVal fileName As String) As String
        Dim id As String = FilterId(Path.GetExtension(fileName))
        If id Is Nothing Then Return Nothing
        Dim filter As IFilter = CreateObject(Value("CLSID\" & id & "\ProgID"))
        CType(filter, IPersistFile).Load(fileName, 0)
        filter.Init(0, 0, IntPtr.Zero, 0)

        Dim sb As New StringBuilder()
        Dim chunk As STAT_CHUNK
        Dim buffer(4095) As Char
        ' A result of 0 means a chunk was returned, and any other HRESULT ends the scan. Chunks
        ' whose flags are not 1 are skipped without reading their text.
        While filter.GetChunk(chunk) = 0
            If chunk.flags = 1 Then ' CHUNK_TEXT
                Dim hr As Integer
                Do
                    ' GetText overwrites count with the number of characters written, so count is
                    ' reset to the full buffer before each call. With the 4096-char buffer, a
                    ' 10000-char text comes back as 4096, 4096 and 1808 characters; the next call
                    ' fails and the loop stops.
                    Dim count As Integer = buffer.Length
                    hr = filter.GetText(count, buffer)
                    ' Positive success codes still append what was written but end the loop,
                    ' because the loop only continues on 0.
                    If hr >= 0 Then sb.Append(buffer, 0, count)
                Loop While hr = 0
            End If
        End While
        Return sb.ToString()
    End Function

    ''' <summary>
    ''' Every key name under the root goes through FilterId. Names that do not start with "." or
    ''' have no filter drop out. Extensions are grouped by filter CLSID, so a filter registered for
    ''' many extensions appears once. Returns Nothing, not an empty collection, when no filter is
    ''' found.
    ''' </summary>
    Public Shared ReadOnly Property IFiltersInfo() As ICollection(Of IFilterInfo)
        Get
            Dim filters As New Dictionary(Of String, IFilterInfo)
            For Each name As String In Registry.ClassesRoot.GetSubKeyNames()
                Dim id As String = FilterId(name)
                If id Is Nothing Then Continue For
                ' New Guid(id) throws if the registered value is not in GUID form.
                If Not filters.ContainsKey(id) Then filters(id) = New IFilterInfo With {.Title = Value("CLSID\" & id), .DllName = Value("CLSID\" & id & "\InprocServer32"), .ClassID = New Guid(id)}
                filters(id).Extensions.Add(name)
            Next
            Return If(filters.Count = 0, Nothing, filters.Values)
        End Get
    End Property

    ''' <summary>
    ''' This is a two-step lookup. The extension's PersistentHandler default value gives a handler
    ''' CLSID, and the key named by the IFilter interface GUID under that handler gives the filter
    ''' CLSID. If either key is missing, the result is Nothing.
    ''' </summary>
    Private Shared Function FilterId(ByVal extension As String) As String
        Dim handler As String = If(extension.StartsWith("."), Value(extension & "\PersistentHandler"), Nothing)
        If handler Is Nothing Then Return Nothing
        Return Value("CLSID\" & handler & "\PersistentAddinsRegistered\{89BCB740-6119-101A-BCB7-00DD010655AF}")
    End Function

    Private Shared Function Value(ByVal key As String) As String
        Using k As RegistryKey = Registry.ClassesRoot.OpenSubKey(key)
            If k Is Nothing Then Return Nothing
            Return CStr(k.GetValue(""))
        End Using
    End Function
End Class
