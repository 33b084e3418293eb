Imports System.Runtime.InteropServices

''' <summary>
''' The Windows IFilter COM interface, as far as IFilterHelper calls it.
''' </summary>
<ComImport(), Guid("89BCB740-6119-101A-BCB7-00DD010655AF"), InterfaceType(ComInterfaceType.InterfaceIsIUnknown)> _
Public Interface IFilter
    <PreserveSig()> Function Init(ByVal grfFlags As Integer, ByVal cAttributes As Integer, ByVal aAttributes As IntPtr, ByRef pFlags As Integer) As Integer
    <PreserveSig()> Function GetChunk(ByRef pStat As STAT_CHUNK) As Integer
    <PreserveSig()> Function GetText(ByRef pcwcBuffer As Integer, <Out(), MarshalAs(UnmanagedType.LPArray)> ByVal awcBuffer As Char()) As Integer
End Interface

''' <summary>
''' A chunk, in the Windows layout with FULLPROPSPEC inline.
''' </summary>
Public Structure STAT_CHUNK
    Public idChunk As Integer
    Public breakType As Integer
    Public flags As Integer
    Public locale As Integer
    Public guidPropSet As Guid
    Public ulKind As Integer
    Public propid As IntPtr
    Public idChunkSource As Integer
    Public cwcStartSource As Integer
    Public cwcLenSource As Integer
End Structure
