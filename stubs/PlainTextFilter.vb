' Stand-in for an IFilter installed on Windows, made by CreateObject from the ProgID in stubs/registry.
Imports System.Runtime.InteropServices
Imports System.Runtime.InteropServices.ComTypes
Imports JalveVex.Gears

''' <summary>
''' Gives a file's whole text as one text chunk.
''' </summary>
<ProgId("Stubs.PlainTextFilter")> _
Public Class PlainTextFilter
    Implements IFilter, IPersistFile

    Private text As String
    Private position As Integer
    Private chunkGiven As Boolean

    Public Sub Load(ByVal pszFileName As String, ByVal dwMode As Integer) Implements IPersistFile.Load
        text = IO.File.ReadAllText(pszFileName)
    End Sub

    Public Function Init(ByVal grfFlags As Integer, ByVal cAttributes As Integer, ByVal aAttributes As IntPtr, ByRef pFlags As Integer) As Integer Implements IFilter.Init
        Return 0
    End Function

    Public Function GetChunk(ByRef pStat As STAT_CHUNK) As Integer Implements IFilter.GetChunk
        If chunkGiven Then Return &H80041700 ' FILTER_E_END_OF_CHUNKS
        chunkGiven = True
        ' Only flags is set here. A real IFilter also fills the other STAT_CHUNK fields, such as
        ' idChunk and locale, which here keep whatever the caller passed.
        pStat.flags = 1 ' CHUNK_TEXT
        Return 0
    End Function

    Public Function GetText(ByRef pcwcBuffer As Integer, ByVal awcBuffer As Char()) As Integer Implements IFilter.GetText
        If position = text.Length Then Return &H80041701 ' FILTER_E_NO_MORE_TEXT
        pcwcBuffer = Math.Min(pcwcBuffer, text.Length - position)
        text.CopyTo(position, awcBuffer, 0, pcwcBuffer)
        position += pcwcBuffer
        Return 0
    End Function

    Public Sub GetClassID(ByRef pClassID As Guid) Implements IPersistFile.GetClassID
    End Sub

    Public Function IsDirty() As Integer Implements IPersistFile.IsDirty
    End Function

    Public Sub Save(ByVal pszFileName As String, ByVal fRemember As Boolean) Implements IPersistFile.Save
    End Sub

    Public Sub SaveCompleted(ByVal pszFileName As String) Implements IPersistFile.SaveCompleted
    End Sub

    Public Sub GetCurFile(ByRef ppszFileName As String) Implements IPersistFile.GetCurFile
    End Sub
End Class
