''' <summary>
''' Checks the section type DataLayout: round trips through a file, XML text and Clone, comparison
''' with IsEquals, listing and filtering of its rows and cells, table attribute edits, and the block
''' counts derived from colspan and rowspan. Most tests start from Grid, a regular table grid with a
''' header row, two Repeater rows and a width attribute; each call builds new objects, so tests that
''' edit it do not affect one another.
''' </summary>
Public Class DataLayoutTests

    ''' <summary>
    ''' Three rows of two cells each give six cells; the second Repeater row has an empty value,
    ''' which HasNoEmptyCell sees below.
    ''' </summary>
    Private Function Grid() As DataLayout
        Dim dl As DataLayout = Layout("Repeater", LayoutType.TableGridRegular, _
            Row(RowSectionType.Header, Cell("Name"), Cell("Amount")), _
            Row(RowSectionType.Repeater, Cell("<GEN:FieldValue Name=""N""/>"), Cell("")), _
            Row(RowSectionType.Repeater, Cell("x"), Cell("y")))
        dl.AddAttribute("width", "100%")
        Return dl
    End Function

    <Fact>
    Public Sub SectionRoundTripsThroughFileTextCloneAndIsEquals()
        Dim dl As DataLayout = Grid()
        ' GetFromXML reads from a path, so the XML text is written to a temp file first; the
        ' Finally deletes it even when an assertion fails.
        Dim path As String = System.IO.Path.GetTempFileName()
        Try
            System.IO.File.WriteAllText(path, dl.GetXMLString())
            Dim read As DataLayout = DataLayout.GetFromXML(path)
            ' IsEquals compares arrays of sections, and the section read back must equal the one
            ' written.
            Assert.True(DataLayout.IsEquals(New DataLayout() {dl}, New DataLayout() {read}))
        Finally
            System.IO.File.Delete(path)
        End Try

        Dim fromText As DataLayout = DataLayout.GetFromString(dl.GetXMLString())
        Assert.Equal(LayoutType.TableGridRegular, fromText.Type)
        Assert.Equal("100%", fromText.TableAttributes(0).AttributeValue)

        ' Clone is deep: changing a cell of the copy leaves the source at Name, and after the
        ' change IsEquals reports the two as different.
        Dim copy As DataLayout = dl.Clone()
        copy.Row(0).Cell(0).Value = "changed"
        Assert.Equal("Name", dl.Row(0).Cell(0).Value)
        Assert.Equal(LayoutType.TableGridRegular, copy.Type)
        Assert.False(DataLayout.IsEquals(New DataLayout() {dl}, New DataLayout() {copy}))
    End Sub

    <Fact>
    Public Sub PanelLayoutOmitsTypeAndReadsBackAsPanel()
        ' A Panel section writes no Type attribute, and text without one reads back as Panel.
        Dim xml As String = Layout("Panel1", LayoutType.Panel, Row(RowSectionType.Others, Cell("a"))).GetXMLString()
        Assert.DoesNotContain("Type=", xml)
        Assert.Equal(LayoutType.Panel, DataLayout.GetFromString(xml).Type)
    End Sub

    <Fact>
    Public Sub IsEqualsIsFalseForNothing()
        Dim one As DataLayout() = {Grid()}
        ' IsEquals gives False when either side is Nothing, even when both are.
        Assert.False(DataLayout.IsEquals(one, Nothing))
        Assert.False(DataLayout.IsEquals(Nothing, Nothing))
    End Sub

    <Fact>
    Public Sub SectionContentIsListedFilteredAndExtended()
        Dim dl As DataLayout = Grid()
        ' GetAllCell flattens every row: 3 rows of 2 cells give 6.
        Assert.Equal(6, dl.GetAllCell().Count)
        Assert.Equal(2, dl.GetRowsByType(RowSectionType.Repeater).Length)
        Assert.Empty(dl.GetRowsByType(RowSectionType.Totals))
        ' The sub-section holds the same row objects as the source, not copies, as Assert.Same
        ' shows, and both Repeater rows.
        Dim repeater As DataLayout = dl.GetSubDataLayoutByRowType(RowSectionType.Repeater)
        Assert.Same(dl.Row(1), repeater.Row(0))
        Assert.Equal(2, repeater.Row.Length)

        ' Grid, with one empty cell, gives False; a section whose only cell holds a single space
        ' gives True.
        Assert.False(dl.HasNoEmptyCell())
        Dim blank As DataLayout = Layout("b", LayoutType.Panel, Row(RowSectionType.Others, Cell(" ")))
        Assert.True(blank.HasNoEmptyCell())
        Assert.True(blank.HasRowAndCell())
        ' A section with no rows has no rows and cells.
        Assert.False(New DataLayout().HasRowAndCell())

        ' AddRows appends after the existing three rows.
        dl.AddRows(New RowControl() {Row(RowSectionType.Totals, Cell("sum"))})
        Assert.Equal(4, dl.Row.Length)
        Assert.Equal("sum", dl.Row(3).Cell(0).Value)

        dl.AddAttribute("border", "0")
        ' Giving both name and value removes width=100% and keeps the border just added.
        dl.RemoveAttribute("width", "100%")
        Assert.Equal("border=0", Text(dl.TableAttributes))
    End Sub

    <Fact>
    Public Sub RemoveAttributeIgnoresNameCaseAndKeepsOnOtherValue()
        Dim dl As DataLayout = Grid()
        ' The name matches ignoring case, but a different value leaves the attribute in place.
        dl.RemoveAttribute("WIDTH", "50%")
        Assert.Equal(1, dl.TableAttributes.Length)
        ' A Nothing value removes the named attribute whatever its value.
        dl.RemoveAttribute("WIDTH", Nothing)
        Assert.Empty(dl.TableAttributes)
    End Sub

    <Fact>
    Public Sub GridGeometryCountsColspanAndRowspan()
        Dim dl As DataLayout = Layout("g", LayoutType.TableGridRegular, _
            Row(RowSectionType.Header, Cell("a", "colspan", "2"), Cell("b")), _
            Row(RowSectionType.Repeater, Cell("c", "rowspan", "2"), Cell("d", "colspan", "2")), _
            Row(RowSectionType.Repeater, Cell("e", "colspan", "2")))
        ' Blocks are colspan times rowspan summed: 2+1 in the header, 1x2+2 in the first Repeater
        ' row, 2 in the last, 9 in all; the Repeater rows alone give 6, and the first row's width
        ' is 3.
        Assert.Equal(9, dl.GetNumberOfBlock())
        Assert.Equal(3, dl.GetNumOfBlockInRow())
        Assert.Equal(6, dl.GetNumOfBlockInSection(RowSectionType.Repeater))
        ' The 6 Repeater blocks over the first row's width of 3 give 2; once that row has no cells
        ' the width is 0 and the result is 0.
        Assert.Equal(2, dl.GetNumOfBlockInRowForSection(RowSectionType.Repeater))
        Assert.Equal(3, dl.GetNumOfBlockInCol())
        Assert.Equal(2, dl.GetNumOfBlockInCol(dl.Row(2)))
        ' With a row given, the column counts use it; with none, the gallery count is 0.
        Assert.Equal(3, dl.GetNumOfBlockInColForGallery(dl.Row(1)))
        Assert.Equal(0, dl.GetNumOfBlockInColForGallery())
        ' A first row that lost all its cells has no width: both give 0.
        For Each c As ColumnControl In dl.Row(0).Cell
            dl.Row(0).RemoveCell(c)
        Next
        Assert.Equal(0, dl.GetNumOfBlockInRow())
        Assert.Equal(0, dl.GetNumOfBlockInRowForSection(RowSectionType.Repeater))
    End Sub

    <Fact>
    Public Sub GalleryRowCountIsItsOwnSumPerRow()
        ' Row 1: (2x3 + 1) / 3 = 2.33 gives 2; row 2: 2 / 2 gives 1.
        Dim dl As DataLayout = Layout("g", LayoutType.TableGridGallery, _
            Row(RowSectionType.Repeater, Cell("a", "colspan", "2", "rowspan", "3"), Cell("b")), _
            Row(RowSectionType.Totals, Cell("c"), Cell("d")))
        ' For a gallery too the row width is the first row's colspan sum: 2 + 1 = 3.
        Assert.Equal(3, dl.GetNumOfBlockInRow())
        ' The gallery width comes from the section's own first row: 2 blocks over width 2.
        Assert.Equal(1, dl.GetNumOfBlockInRowForSection(RowSectionType.Totals))
    End Sub

    <Fact>
    Public Sub NoRowsGiveZero()
        Dim dl As New DataLayout("e", LayoutType.TableGridRegular)
        ' With no rows at all both counts are 0.
        Assert.Equal(0, dl.GetNumOfBlockInRow())
        Assert.Equal(0, dl.GetNumOfBlockInRowForSection(RowSectionType.Repeater))
    End Sub

End Class
