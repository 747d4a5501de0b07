''' <summary>
''' Checks the page-level LayoutDefinition, which holds an array of sections: round trips through a
''' file, text and Clone, lookups by section name, layout type and panel control name, cell and
''' column-span counts, and removal by type. Page builds a new page on each call with two PageButton
''' sections around a regular grid named Repeater, so lookups by type show which of several matches
''' wins.
''' </summary>
Public Class LayoutDefinitionTests

    Private Function Page() As LayoutDefinition
        Dim def As New LayoutDefinition()
        ' The header spans 2 + 1 + 3 = 6 columns, the count given for Repeater; its 3 header
        ' cells, 1 Repeater cell and the two button cells make the 6 cells GetAllCell returns.
        Dim grid As DataLayout = Layout("Repeater", LayoutType.TableGridRegular, _
            Row(RowSectionType.Header, Cell("a", "colspan", "2"), Cell("b"), Cell("c", "colspan", "3")), _
            Row(RowSectionType.Repeater, Cell("d")))
        grid.PanelControlName = "TableControlGrid"
        def.Layout = New DataLayout() {Layout("PageButtons", LayoutType.PageButton, Row(RowSectionType.Others, Cell("ok"))), _
                                       grid, _
                                       Layout("Button", LayoutType.PageButton, Row(RowSectionType.Others, Cell("save")))}
        Return def
    End Function

    <Fact>
    Public Sub PageDefinitionRoundTripsThroughFileTextAndClone()
        Dim def As LayoutDefinition = Page()
        Dim path As String = System.IO.Path.GetTempFileName()
        Try
            ' SaveToXML reports success with True; the text read back must match the source
            ' exactly, PanelControlName included.
            Assert.True(LayoutDefinition.SaveToXML(path, def))
            Dim read As LayoutDefinition = LayoutDefinition.GetFromXML(path)
            Assert.Equal(def.GetXMLstring(), read.GetXMLstring())
            Assert.Equal("TableControlGrid", read.Layout(1).PanelControlName)
        Finally
            System.IO.File.Delete(path)
        End Try

        ' Reading from text keeps all three sections in order with their types.
        Dim fromText As LayoutDefinition = LayoutDefinition.GetLayoutFromString(def.GetXMLstring())
        Assert.Equal(3, fromText.Layout.Length)
        Assert.Equal(LayoutType.TableGridRegular, fromText.Layout(1).Type)

        ' Clone makes new sections yet writes the same XML text.
        Dim copy As LayoutDefinition = def.Clone()
        Assert.NotSame(def.Layout(0), copy.Layout(0))
        Assert.Equal(def.GetXMLstring(), copy.GetXMLstring())
    End Sub

    <Fact>
    Public Sub BadTextGivesNothing()
        ' Cut-off XML gives Nothing instead of throwing.
        Assert.Null(LayoutDefinition.GetLayoutFromString("<LayoutDefinition><Layout"))
    End Sub

    <Fact>
    Public Sub SectionsAreFoundByNameTypeAndPanelControlName()
        Dim def As LayoutDefinition = Page()
        ' SectionNameType.Repeater finds the grid named Repeater.
        Assert.Same(def.Layout(1), def.GetLayoutSection(SectionNameType.Repeater))
        ' With two PageButton sections, the first in the array is returned.
        Assert.Same(def.Layout(0), def.GetLayoutByType(LayoutType.PageButton))
        ' Both the panel control name and the type must match; the same name with the gallery type
        ' finds nothing below.
        Assert.Same(def.Layout(1), def.GetDataLayout("TableControlGrid", LayoutType.TableGridRegular))
        Assert.Equal(6, def.GetAllCell().Count)
        ' The column-span count comes from the header row alone: the Repeater row's extra cell is
        ' not added.
        Assert.Equal(6, def.GetColumnSpanCount("Repeater"))
        Assert.Equal("text", LayoutDefinition.CreateCell("text").Value)
    End Sub

    <Fact>
    Public Sub SectionsNotFoundGiveNothingOrZero()
        Dim def As LayoutDefinition = Page()
        ' Lookups that find nothing give Nothing, on this page and on an empty one.
        Assert.Null(def.GetLayoutSection(SectionNameType.EmptyPanel))
        Assert.Null(def.GetLayoutByType(LayoutType.RootLayout))
        Assert.Null(def.GetDataLayout("TableControlGrid", LayoutType.TableGridGallery))
        Assert.Null(New LayoutDefinition().GetDataLayout("TableControlGrid", LayoutType.TableGridRegular))
        Assert.Equal(0, def.GetColumnSpanCount("Footer"))
        Assert.Equal(0, New LayoutDefinition().GetColumnSpanCount("Repeater"))
        ' A first row whose cell array is Nothing counts 0 spans, as do an unknown name and an
        ' empty page.
        def.Layout(1).Row(0).Cell = Nothing
        Assert.Equal(0, def.GetColumnSpanCount("Repeater"))
    End Sub

    <Fact>
    Public Sub RemoveLayoutByTypeRemovesEveryLayoutOfTheType()
        Dim def As LayoutDefinition = Page()
        ' Both PageButton sections go, leaving only the grid.
        def.RemoveLayoutByType(LayoutType.PageButton)
        Assert.Equal(1, def.Layout.Length)
        Assert.Equal(LayoutType.TableGridRegular, def.Layout(0).Type)
    End Sub

End Class
