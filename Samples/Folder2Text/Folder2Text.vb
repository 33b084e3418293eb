' Converts each file directly inside one folder to text with IFilterHelper.GetText, writes that
' text beside the source file under its name plus .txt, and reports per-file time plus totals for
' count, time and throughput.
Imports JalveVex.Gears
Imports System.IO

''' <summary>
''' Console utility for converting files in given folder to text.
''' </summary>
Class Folder2Text

    Shared Sub Main(ByVal args As String())
        Console.WriteLine("Folder2Text - converts files in given folder to text")
        Console.WriteLine("Usage: folder2text.exe <source folder name>")
        Console.WriteLine("")
        ' Exactly one argument is required; otherwise only the usage banner is printed.
        If args.Length <> 1 Then Return

        Dim di As New DirectoryInfo(args(0))
        Dim files As FileInfo() = di.GetFiles

        If files Is Nothing OrElse files.Length = 0 Then
            Console.WriteLine("Folder is empty")
            Return
        End If
        Dim dtStart As DateTime = DateTime.Now
        Dim cnt As Long = 0
        Dim size As Double = 0

        For i As Integer = 0 To files.Length - 1
            Dim dt As DateTime = DateTime.Now
            ' A Nothing result marks the file as skipped, so it is not counted and no .txt is
            ' written.
            Dim s As String = IFilterHelper.GetText(files(i).FullName)

            If s Is Nothing Then
                Console.WriteLine(" {0} -- skipped", files(i).Name)
            Else
                cnt += 1
                ' Only the source bytes of converted files are summed, not the size of the written
                ' text.
                size += files(i).Length

                Using sw As StreamWriter = File.CreateText(files(i).FullName & ".txt")
                    sw.Write(s)
                End Using

                Console.WriteLine(" {0} -- {1}", files(i).Name, DateTime.Now.Subtract(dt))
            End If
        Next
        Console.WriteLine()
        Dim ts As TimeSpan = DateTime.Now.Subtract(dtStart)
        ' Converts bytes to megabytes, so 3,145,728 bytes becomes 3.
        size /= (1024 * 1024)

        Console.WriteLine("Files  {0} of {1} processed.", cnt, files.Length)
        Console.WriteLine("Time : {0} ", ts)
        Console.WriteLine("Size : {0} mb - {1} mb/s", size, size / ts.TotalSeconds)
    End Sub
End Class
