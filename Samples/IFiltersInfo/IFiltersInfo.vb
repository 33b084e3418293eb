' Prints each installed IFilter's title, DLL name, class ID and extensions to the console in
' dashed blocks, or a notice when IFilterHelper.IFiltersInfo is Nothing.
Imports JalveVex.Gears

Class IFiltersInfo

    <STAThread()> _
    Public Shared Sub Main()
        ' Only Nothing triggers the notice; an empty collection goes to the loop and prints
        ' nothing at all.
        If IFilterHelper.IFiltersInfo Is Nothing Then
            Console.WriteLine("There are no installed IFilters")
        Else
            For Each filter As IFilterInfo In IFilterHelper.IFiltersInfo
                Console.WriteLine("--------------------------------------------------")
                Console.WriteLine("Title      : " & filter.Title)
                Console.WriteLine("DLL Name   : " & filter.DllName)
                Console.WriteLine("ClassID    : " & filter.ClassID.ToString())
                Console.WriteLine("Extensions : " & filter.GetExtensionsString())
                Console.WriteLine("")
            Next
        End If
    End Sub

End Class
