' Extracts text from the single file named on the command line through
' Gears.IFilterHelper.GetText, writes it beside the source under the same name plus ".txt", and
' prints the elapsed seconds. Usage lines print on every run; any argument count but one stops
' there.
Imports System.IO

Class File2Text
    Public Shared Sub Main(ByVal args As String())
        System.Console.WriteLine("File2Text - converts file to text")
        System.Console.WriteLine("Usage: file2text.exe <file name>")
        System.Console.WriteLine("")

        If args.Length <> 1 Then
            Return
        End If
        Dim fi As FileInfo = New FileInfo(args(0))

        Dim dtStart As System.DateTime
        Dim sData As String = Nothing

        dtStart = System.DateTime.Now
        ' On failure the exception details print and sData stays Nothing, yet the output file is
        ' still created below.
        Try
            sData = Gears.IFilterHelper.GetText(fi.FullName)
        Catch ex As System.Exception
            System.Console.WriteLine(" caught a " & ex.GetType().ToString())
            System.Console.WriteLine(" with message: " & ex.Message)
            System.Console.WriteLine(" stack trace: " & ex.StackTrace)
        End Try
        Dim writer As StreamWriter = File.CreateText(fi.FullName & ".txt")
        Try
            writer.Write(sData)
        Finally
            If writer IsNot Nothing Then
                writer.Close()
            End If
        End Try

        Dim dur As System.TimeSpan = System.DateTime.Now.Subtract(dtStart)

        System.Console.WriteLine("Converting took {0}", dur.TotalSeconds)
    End Sub
End Class
