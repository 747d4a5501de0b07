''' <summary>
''' Checks the attribute, cell and row types: that Clone gives copies whose edits leave the source
''' alone, that XML text read back with GetFromString keeps content and spans, and how lookups,
''' edits and removals treat name case, which differs between the shared AttributeType helpers and
''' the cell's own methods. Each test builds its input with the Build helpers and compares attribute
''' lists through Text, so order is asserted as well as content. The tests share no state.
''' </summary>
Public Class CellAndRowTests

    <Fact>
    Public Sub AttributeListsAreCopiedSerializedAndEdited()
        Dim attrs As AttributeType() = {New AttributeType("class", "thc"), New AttributeType("colspan", "2")}
        ' Editing the copy must leave the source value at thc, so Clone makes new AttributeType
        ' objects rather than copying references.
        Dim copy As AttributeType() = AttributeType.Clone(attrs)
        copy(0).AttributeValue = "other"
        Assert.Equal("thc", attrs(0).AttributeValue)
        ' A Nothing array clones to an empty array, not to Nothing.
        Assert.Empty(AttributeType.Clone(Nothing))

        ' One attribute written to XML text and read back must keep both its name and its value.
        Dim read As AttributeType = AttributeType.GetFromString(attrs(1).GetXMLstring())
        Assert.Equal("colspan=2", Text({read}))

        ' Adding style has to grow the array, so the caller's variable is replaced with a longer
        ' array: the parameter is passed by reference.
        AttributeType.AddOrUpdateAttribute(attrs, "style", "x")
        ' Class matches the existing class entry ignoring case, so that entry is updated where it
        ' stands and takes both the new spelling and the new value, which is why Class=tch stays
        ' first.
        AttributeType.AddOrUpdateAttribute(attrs, "Class", "tch")
        Assert.Equal("Class=tch;colspan=2;style=x", Text(attrs))
        ' Removal ignores case too: STYLE takes out style.
        AttributeType.RemoveAttribute(attrs, "STYLE")
        Assert.Equal("Class=tch;colspan=2", Text(attrs))
        Assert.True(AttributeType.HasAttribute(attrs, "CLASS"))
        Assert.False(AttributeType.HasAttribute(attrs, "style"))
        Assert.Equal("tch", AttributeType.GetAttributeValue(attrs, "class"))
        ' A name that is not there gives an empty string.
        Assert.Equal("", AttributeType.GetAttributeValue(attrs, "style"))
        ' The text 2 is parsed, so the default 1 is not used.
        Assert.Equal(2, AttributeType.GetAttributeIntValue(attrs, "colspan", 1))
    End Sub

    <Fact>
    Public Sub IntValueMatchesNameCaseAndFallsBackToDefault()
        Dim attrs As AttributeType() = {New AttributeType("ColSpan", "3"), New AttributeType("rowspan", "abc")}
        ' Unlike the other shared lookups, the integer lookup matches case exactly: ColSpan is not
        ' colspan, so the default 1 comes back.
        Assert.Equal(1, AttributeType.GetAttributeIntValue(attrs, "colspan", 1))
        ' A value that does not parse as an integer also gives the default.
        Assert.Equal(5, AttributeType.GetAttributeIntValue(attrs, "rowspan", 5))
        ' A Nothing array gives the default as well.
        Assert.Equal(7, AttributeType.GetAttributeIntValue(Nothing, "rowspan", 7))
    End Sub

    <Fact>
    Public Sub CellsAreCopiedSerializedAndEdited()
        Dim c As ColumnControl = Cell("<GEN:FieldValue/>", "colspan", "2", "rowspan", "3")
        ' CellSpan follows the colspan attribute; setting colspan to 4 on the copy leaves the
        ' source at 2, so the cell's attributes are copied too.
        Dim copy As ColumnControl = c.Clone()
        copy.UpdateAttribute("colspan", "4")
        Assert.Equal(2, c.CellSpan)
        ' The array form copies each cell in turn, keeping the copy's colspan of 4; a Nothing
        ' array gives an empty one.
        Dim copies As ColumnControl() = ColumnControl.Clone(New ColumnControl() {c, copy})
        Assert.NotSame(c, copies(0))
        Assert.Equal(4, copies(1).CellSpan)
        Assert.Empty(ColumnControl.Clone(Nothing))

        ' The value, itself markup text, must survive the round trip, and rowspan 3 comes back as
        ' RowSpan.
        Dim read As ColumnControl = ColumnControl.GetFromString(c.GetXMLstring())
        Assert.Equal("<GEN:FieldValue/>", read.Value)
        Assert.Equal(3, read.RowSpan)
        ' ClonnedAttributes hands out copies, so setting the first to 9 leaves the cell's colspan
        ' at 2.
        Dim attrs As AttributeType() = c.ClonnedAttributes()
        attrs(0).AttributeValue = "9"
        Assert.Equal("2", c.GetAttributeValue("colspan"))
        Assert.Equal("", c.GetAttributeValue("style"))
        Assert.True(c.HasAttribute("rowspan"))
        ' Unlike AttributeType.HasAttribute, the cell's HasAttribute is case-sensitive: RowSpan
        ' does not find rowspan.
        Assert.False(c.HasAttribute("RowSpan"))
        ' A cell with no rowspan attribute reports RowSpan 1.
        Assert.Equal(1, New ColumnControl().RowSpan)

        ' The update replaces the class just added rather than adding a second one, while style is
        ' new and goes to the end; the later removal by CLASS ignores case.
        c.AddAttribute("class", "ttc")
        c.AddOrUpdateAttribute("class", "thc")
        c.AddOrUpdateAttribute("style", "x")
        Assert.Equal("colspan=2;rowspan=3;class=thc;style=x", Text(c.CellAttributes))
        c.RemoveAttribute("CLASS")
        Assert.Equal("colspan=2;rowspan=3;style=x", Text(c.CellAttributes))
    End Sub

    <Fact>
    Public Sub RemoveAttributesKeepsOnlySpansInAnyCaseWhenAsked()
        Dim c As ColumnControl = Cell("a", "ColSpan", "2", "ROWSPAN", "3", "class", "ttc")
        ' True keeps colspan and rowspan whatever their case and drops the rest; False then
        ' removes every attribute.
        c.RemoveAttributes(True)
        Assert.Equal("ColSpan=2;ROWSPAN=3", Text(c.CellAttributes))
        c.RemoveAttributes(False)
        Assert.Empty(c.CellAttributes)
    End Sub

    <Fact>
    Public Sub RowsAreCopiedSerializedAndEdited()
        Dim first As ColumnControl = Cell("a")
        Dim r As RowControl = Row(RowSectionType.Totals, first, Cell("b"))
        r.Name = "sums"
        r.AddAttribute("class", "tch")
        ' Row Clone is deep: changing a cell of the copy leaves the source cell as it was, and
        ' type and name are carried over.
        Dim copy As RowControl = r.Clone()
        copy.Cell(0).Value = "changed"
        Assert.Equal("a", r.Cell(0).Value)
        Assert.Equal(RowSectionType.Totals, copy.Type)
        Assert.Equal("sums", copy.Name)
        ' A Nothing entry stays Nothing in the copied array, while its neighbour is copied with
        ' its class attribute.
        Dim copies As RowControl() = RowControl.Clone(New RowControl() {r, Nothing})
        Assert.Equal("tch", copies(0).RowAttributes(0).AttributeValue)
        Assert.Null(copies(1))
        Assert.Empty(RowControl.Clone(Nothing))

        ' The round trip keeps the row section type and both cells.
        Dim read As RowControl = RowControl.GetFromString(r.GetXMLstring())
        Assert.Equal(RowSectionType.Totals, read.Type)
        Assert.Equal(2, read.Cell.Length)
        ' Editing the array that ClonnedAttributes returns leaves the row's own class attribute at
        ' tch.
        r.ClonnedAttributes()(0).AttributeValue = "x"
        Assert.True(r.HasAttribute("class"))
        Assert.False(r.HasAttribute("style"))
        Assert.Equal("class=tch", Text(r.RowAttributes))

        ' Removing the first cell object leaves only b.
        r.RemoveCell(first)
        Assert.Equal("b", r.Cell.Single().Value)
    End Sub

End Class
