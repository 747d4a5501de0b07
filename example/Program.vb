''' <summary>
''' Prints each section of a page's layout definition and what its handler gives.
''' Usage: dotnet run --project example -- PAGE.xml [DEVICESIZE]
''' </summary>
Module Program

    Function Main(ByVal args() As String) As Integer
        If args.Length < 1 Then
            Console.Error.WriteLine("usage: dotnet run --project example -- PAGE.xml [DEVICESIZE]")
            Return 2
        End If
        Dim deviceSize As DeviceSizeEnum = DeviceSizeEnum.StandardDesktop
        If args.Length > 1 Then deviceSize = [Enum].Parse(Of DeviceSizeEnum)(args(1), True)

        Dim page As LayoutDefinition = LayoutDefinition.GetFromXML(args(0))
        For Each dl As DataLayout In page.Layout
            Dim handler As BaseLayout = dl.LayoutManager(False, BaseLayout.LayoutLocationType.PageLevel, deviceSize)
            ' A blank panel shows its parent's tabs; a page-level section's parent is the page's root layout.
            If dl.Type = LayoutType.BlankPanel Then handler.ParentDataLayout = New DataLayout("Root", LayoutType.RootLayout)
            Console.WriteLine("{0} ({1})", dl.Name, dl.Type)
            Console.WriteLine("  blocks in row: {0}", dl.GetNumOfBlockInRow())
            Console.WriteLine("  tabs: {0}", String.Join(" | ", handler.TabsList.ToArray()))
            Console.WriteLine("  default selected column: {0}", handler.GetDefaultSelectedColumnIndex())
            Console.WriteLine("  prototype: {0}", handler.GetPrototype().Type)
        Next
        Return 0
    End Function

End Module
