Imports System.IO
Imports Xunit

''' <summary>
''' Starts each program as a user does, on files in a new folder.
''' </summary>
Public Class ProgramsTests
    ''' <summary>
    ''' xUnit creates a new instance for each test, so every test gets its own random temp folder.
    ''' The trailing "/" lets file names be appended directly.
    ''' </summary>
    Private ReadOnly dir As String = Directory.CreateDirectory(Path.GetTempPath() & Path.GetRandomFileName()).FullName & "/"

    ''' <summary>
    ''' Console output stays redirected to the StringWriter after the call. Running the exe in the
    ''' current AppDomain means the result is everything the program wrote while it ran.
    ''' </summary>
    Private Function Run(ByVal exe As String, ByVal ParamArray args As String()) As String
        Dim output As New StringWriter()
        Console.SetOut(output)
        AppDomain.CurrentDomain.ExecuteAssembly(exe, args)
        Return output.ToString()
    End Function

    <Fact()> Public Sub Folder2Text()
        File.WriteAllText(dir & "a.log", "log text")
        File.WriteAllText(dir & "b.bin", "")
        Assert.Contains("b.bin -- skipped", Run("folder2text.exe", dir))
        Assert.Equal("log text", File.ReadAllText(dir & "a.log.txt"))
        Assert.False(File.Exists(dir & "b.bin.txt"))
        Assert.Contains("Folder is empty", Run("folder2text.exe", Directory.CreateDirectory(dir & "empty").FullName))
    End Sub

    <Fact()> Public Sub File2Text()
        Dim text As New String("x"c, 10000)
        File.WriteAllText(dir & "long.txt", text)
        ' The 10000-character text is longer than the 4096-char buffer in IFilterHelper.GetText,
        ' so this checks that text gathered over several GetText calls comes back whole.
        Run("file2text.exe", dir & "long.txt")
        Assert.Equal(text, File.ReadAllText(dir & "long.txt.txt"))
        Assert.Contains("caught a System.IO.FileNotFoundException", Run("file2text.exe", dir & "missing.txt"))
        ' Even when the input file is missing, an empty output file is still expected.
        Assert.Equal("", File.ReadAllText(dir & "missing.txt.txt"))
    End Sub

    <Fact()> Public Sub IFiltersInfo()
        Dim output As String = Run("IFiltersInfo.exe")
        For Each value As String In {"Plain Text filter", "Stubs.dll", "d2b7e9a4-1c38-4f65-8a0b-7e4f3c9d5b12", ".txt", ".log"}
            Assert.Contains(value, output)
        Next
    End Sub
End Class
