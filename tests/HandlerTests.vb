''' <summary>
''' Checks the handlers that DataLayout.LayoutManager gives for each section type: which class comes
''' back, that it is kept on the section while its flags are reset by every call, the designer tabs
''' it lists, the cell and row attributes it proposes for each device size, row section and column
''' index, section headings, row sections, the mobile flag and the default selected column. Most
''' handlers come from Build.Handler on a fresh section; tests needing content build their own. One
''' test changes the user setting ModernFamily and puts it back to False in a Finally, so the others
''' see it unset.
''' </summary>
Public Class HandlerTests

    <Fact>
    Public Sub LayoutManagerGivesKeepsAndFlagsTheHandlerOfEachType()
        ' One entry for each LayoutType value and the handler class it must produce.
        Dim expected As New Dictionary(Of LayoutType, Type) From {
            {LayoutType.PanelHeader, GetType(PanelHeaderLayout)},
            {LayoutType.SearchAndFilter, GetType(SearchAndFilterLayout)},
            {LayoutType.PanelButton, GetType(PanelButtonLayout)},
            {LayoutType.RecordGrid, GetType(RecordGridLayout)},
            {LayoutType.TableGridRegular, GetType(TableGridRegularLayout)},
            {LayoutType.TableGridScrolling, GetType(TableGridScrollingLayout)},
            {LayoutType.TableGridGallery, GetType(TableGridGalleryRegularLayout)},
            {LayoutType.TableGridGalleryWithScrolling, GetType(TableGridGalleryScrollingLayout)},
            {LayoutType.RecordPanel, GetType(RecordPanelLayout)},
            {LayoutType.TablePanel, GetType(TablePanelLayout)},
            {LayoutType.Panel, GetType(PanelLayout)},
            {LayoutType.BlankPanel, GetType(BlankPanelLayout)},
            {LayoutType.PageButton, GetType(PageButtonLayout)},
            {LayoutType.RootLayout, GetType(RootLayout)}}
        ' The count check makes the test fail when a LayoutType value has no entry here.
        Assert.Equal([Enum].GetValues(GetType(LayoutType)).Length, expected.Count)
        For Each pair In expected
            Dim dl As New DataLayout("x", pair.Key)
            ' The handler keeps the section it was made for.
            Dim handler As BaseLayout = dl.LayoutManager(False, LayoutLocationType.PageLevel, DeviceSizeEnum.Web)
            Assert.IsType(pair.Value, handler)
            Assert.Same(dl, handler.DataLayout)
            ' A second call on the same section returns the same handler even with other
            ' arguments, so the handler is made once and reused.
            Assert.Same(handler, dl.LayoutManager(True, LayoutLocationType.RecordPanel, DeviceSizeEnum.Web))
        Next

        Dim layout As New DataLayout("x", LayoutType.Panel)
        Dim h As BaseLayout = layout.LayoutManager(True, LayoutLocationType.RecordPanel, DeviceSizeEnum.Web)
        ' Each call rewrites the reused handler's flags: IsMaster from the first argument, the two
        ' inside flags from the location, so h changes with every later call.
        Assert.True(h.IsMaster AndAlso h.IsInsideRecordPanel AndAlso Not h.IsInsideTablePanel)
        layout.LayoutManager(False, LayoutLocationType.WorkFlow, DeviceSizeEnum.Web)
        ' A WorkFlow location counts as inside a record panel.
        Assert.True(Not h.IsMaster AndAlso h.IsInsideRecordPanel AndAlso Not h.IsInsideTablePanel)
        layout.LayoutManager(False, LayoutLocationType.TablePanel, DeviceSizeEnum.Web)
        Assert.True(Not h.IsInsideRecordPanel AndAlso h.IsInsideTablePanel)
        layout.LayoutManager(False, LayoutLocationType.PageLevel, DeviceSizeEnum.Web)
        Assert.True(Not h.IsInsideRecordPanel AndAlso Not h.IsInsideTablePanel)
    End Sub

    <Fact>
    Public Sub TabsListNamesTheDesignerTabsOfEachPageLevelPanel()
        ' A page-level Panel lists these eight tabs in this order; the test that rebuilds the list
        ' relies on the count of eight.
        Assert.Equal(New String() {LayoutDefinition.HeaderFooterMenuPage, LayoutDefinition.ReportFormTabPage, _
                                   LayoutDefinition.ChartsTabPage, LayoutDefinition.FieldTabPage, _
                                   LayoutDefinition.GoogleMapTabPage, LayoutDefinition.FiltersTabPage, _
                                   LayoutDefinition.PageButtonsTabPage, LayoutDefinition.OtherTabPage}, _
                     Handler(LayoutType.Panel).TabsList.Cast(Of String)())
    End Sub

    <Fact>
    Public Sub TabsListButtonsAndFiltersFollowHandlerAndLocation()
        ' Button tabs depend on both handler and location: a record panel inside a record panel
        ' gets PageButtons, while a panel in a table panel or in a workflow gets Buttons.
        Assert.Contains("PageButtons", Handler(LayoutType.RecordPanel, loc:=LayoutLocationType.RecordPanel).TabsList.Cast(Of String))
        Assert.Contains("Buttons", Handler(LayoutType.Panel, loc:=LayoutLocationType.TablePanel).TabsList.Cast(Of String))
        Assert.Contains("Buttons", Handler(LayoutType.Panel, loc:=LayoutLocationType.WorkFlow).TabsList.Cast(Of String))
        Assert.Contains("FilterButtons", Handler(LayoutType.SearchAndFilter).TabsList.Cast(Of String))
        ' Scrolling grids, plain or gallery, list row buttons and filters above the columns, and
        ' no plain Filters tab.
        For Each grid As LayoutType In {LayoutType.TableGridScrolling, LayoutType.TableGridGalleryWithScrolling}
            Dim tabs As ArrayList = Handler(grid).TabsList
            Assert.Contains("RowButtons", tabs.Cast(Of String))
            Assert.Contains("AboveColumnFilters", tabs.Cast(Of String))
            Assert.DoesNotContain("Filters", tabs.Cast(Of String))
        Next
    End Sub

    <Fact>
    Public Sub BlankPanelTakesItsParentsTabs()
        ' A blank panel shows the tabs of ParentDataLayout, which is set here before TabsList is
        ' read; a regular grid parent brings RowButtons.
        Dim blank As BaseLayout = Handler(LayoutType.BlankPanel)
        blank.ParentDataLayout = New DataLayout("grid", LayoutType.TableGridRegular)
        Assert.Contains("RowButtons", blank.TabsList.Cast(Of String))
    End Sub

    <Fact>
    Public Sub TabsListIsKeptUntilSetToNothing()
        ' TabsList is built on first read and then kept, so clearing the returned list empties the
        ' handler's own list.
        Dim panel As BaseLayout = Handler(LayoutType.Panel)
        panel.TabsList.Clear()
        Assert.Empty(panel.TabsList)
        ' Only setting the field to Nothing makes the next read rebuild the eight names.
        panel._tabsList = Nothing
        Assert.Equal(8, panel.TabsList.Count)
    End Sub

    <Fact>
    Public Sub TableGridCellAndRowAttributesPerDeviceSize()
        ' For Web the regular grid's cell attributes depend on section and column index: Header
        ' indexes 3 and 4 get classes of their own, the second with an inline style.
        Dim web As BaseLayout = Handler(LayoutType.TableGridRegular, DeviceSizeEnum.Web)
        Assert.Equal("class=thcnb", Text(web.GetCellAttribute(3, RowSectionType.Header)))
        Assert.Equal("class=thcwb;style=padding:0px;vertical-align:middle;", Text(web.GetCellAttribute(4, RowSectionType.Header)))
        ' From index 5 the Header cell gets the plain thc with scope=col.
        Assert.Equal("class=thc;scope=col", Text(web.GetCellAttribute(5, RowSectionType.Header)))
        ' In Repeater, index 2 gets scope=row, index 3 a class of its own, and index 4 the plain
        ' ttc.
        Assert.Equal("class=ticnb;scope=row", Text(web.GetCellAttribute(2, RowSectionType.Repeater)))
        Assert.Equal("class=ticwb", Text(web.GetCellAttribute(3, RowSectionType.Repeater)))
        Assert.Equal("class=ttc", Text(web.GetCellAttribute(4, RowSectionType.Repeater)))
        ' Others cells get nothing; the Header row gets class tch, Repeater rows nothing.
        Assert.Empty(web.GetCellAttribute(0, RowSectionType.Others))
        Assert.Equal("class=tch", Text(web.GetRowAttribute(RowSectionType.Header)))
        Assert.Empty(web.GetRowAttribute(RowSectionType.Repeater))

        ' Mobile uses one cell class throughout, adding scope=col in Header, scope=row at index 2
        ' in Repeater and Totals, and a right-aligned top style at Totals index 3; it sets no row
        ' attributes.
        Dim mobile As BaseLayout = Handler(LayoutType.TableGridScrolling, DeviceSizeEnum.Mobile)
        Assert.Equal("class=mobileTableCell;scope=col", Text(mobile.GetCellAttribute(0, RowSectionType.Header)))
        Assert.Equal("class=mobileTableCell;scope=row", Text(mobile.GetCellAttribute(2, RowSectionType.Repeater)))
        Assert.Equal("class=mobileTableCell", Text(mobile.GetCellAttribute(3, RowSectionType.Repeater)))
        Assert.Equal("class=mobileTableCell", Text(mobile.GetCellAttribute(1, RowSectionType.Totals)))
        Assert.Equal("class=mobileTableCell;scope=row", Text(mobile.GetCellAttribute(2, RowSectionType.Totals)))
        Assert.Equal("class=mobileTableCell;style=text-align:right;vertical-align:top", Text(mobile.GetCellAttribute(3, RowSectionType.Totals)))
        Assert.Empty(mobile.GetRowAttribute(RowSectionType.Header))

        ' Tablet follows the same pattern with its own class, except that Repeater index 0 also
        ' gets scope=row.
        Dim tablet As BaseLayout = Handler(LayoutType.TableGridRegular, DeviceSizeEnum.Tablet)
        Assert.Equal("class=tabletTableCell;scope=col", Text(tablet.GetCellAttribute(0, RowSectionType.Header)))
        Assert.Equal("class=tabletTableCell;scope=row", Text(tablet.GetCellAttribute(0, RowSectionType.Repeater)))
        Assert.Equal("class=tabletTableCell", Text(tablet.GetCellAttribute(4, RowSectionType.Repeater)))
        Assert.Equal("class=tabletTableCell;scope=row", Text(tablet.GetCellAttribute(2, RowSectionType.Totals)))
        Assert.Equal("class=tabletTableCell;style=text-align:right;vertical-align:top", Text(tablet.GetCellAttribute(3, RowSectionType.Totals)))
        Assert.Empty(tablet.GetRowAttribute(RowSectionType.Header))

        ' StandardDesktop proposes no cell attributes, yet its Header row still gets class tch.
        Dim desktop As BaseLayout = Handler(LayoutType.TableGridRegular, DeviceSizeEnum.StandardDesktop)
        Assert.Empty(desktop.GetCellAttribute(0, RowSectionType.Header))
        Assert.Equal("class=tch", Text(desktop.GetRowAttribute(RowSectionType.Header)))
    End Sub

    <Fact>
    Public Sub WebTotalsFollowModernFamily()
        Dim web As BaseLayout = Handler(LayoutType.TableGridRegular, DeviceSizeEnum.Web)
        ' The setting is read each time attributes are asked for, not when the handler is made:
        ' the same handler gives a different Totals class after it changes.
        Try
            ' ModernFamily is False until a host sets it.
            Assert.Equal("class=ttc;scope=row", Text(web.GetCellAttribute(0, RowSectionType.Totals)))
            Assert.Equal("class=ttc;style=text-align:right", Text(web.GetCellAttribute(1, RowSectionType.Totals)))
            ' Setting ModernFamily True swaps the Totals class and drops scope=row; the Finally
            ' sets it back for the other tests.
            Global.GalvaVik.Designer.My.MySettings.Default.ModernFamily = True
            Assert.Equal("class=tableCellValue", Text(web.GetCellAttribute(0, RowSectionType.Totals)))
        Finally
            Global.GalvaVik.Designer.My.MySettings.Default.ModernFamily = False
        End Try
    End Sub

    <Fact>
    Public Sub GalleryCellAttributesAreWebOnly()
        ' Gallery cells get attributes only for Web: header cells hidden with display: none,
        ' Repeater indexes 2 and 3 gallery classes with a 33% style, and Totals a gallery class
        ' with scope or right alignment.
        Dim web As BaseLayout = Handler(LayoutType.TableGridGallery, DeviceSizeEnum.Web)
        Assert.Equal("class=thc;style=display: none", Text(web.GetCellAttribute(0, RowSectionType.Header)))
        Assert.Equal("class=gallerytic;style=33%", Text(web.GetCellAttribute(2, RowSectionType.Repeater)))
        Assert.Equal("class=galleryttc;style=33%", Text(web.GetCellAttribute(3, RowSectionType.Repeater)))
        Assert.Equal("class=galleryttl;scope=row", Text(web.GetCellAttribute(0, RowSectionType.Totals)))
        Assert.Equal("class=galleryttl;style=text-align:right", Text(web.GetCellAttribute(1, RowSectionType.Totals)))
        Assert.Equal("class=tch", Text(web.GetRowAttribute(RowSectionType.Header)))

        ' A tablet scrolling gallery gets no cell attributes and no Header row attributes.
        Dim tablet As BaseLayout = Handler(LayoutType.TableGridGalleryWithScrolling, DeviceSizeEnum.Tablet)
        Assert.Empty(tablet.GetCellAttribute(0, RowSectionType.Header))
        Assert.Empty(tablet.GetRowAttribute(RowSectionType.Header))
    End Sub

    <Fact>
    Public Sub OtherHandlersGiveNoAttributes()
        ' Handlers other than table grids propose nothing, even for Web.
        Dim panel As BaseLayout = Handler(LayoutType.RecordPanel, DeviceSizeEnum.Web)
        Assert.Empty(panel.GetCellAttribute(0, RowSectionType.Header))
        Assert.Empty(panel.GetRowAttribute(RowSectionType.Header))
    End Sub

    <Fact>
    Public Sub HeadingsRowSectionsAndMobile()
        Dim grid As BaseLayout = Handler(LayoutType.TableGridRegular)
        Dim gallery As New DataLayout("g", LayoutType.TableGridGalleryWithScrolling)
        ' Headings follow the row section, but the Repeater heading also depends on the section
        ' passed in: Table Rows for a regular grid, Table Columns for a gallery; Others has none.
        Assert.Equal("Column Headings", grid.GetSectionHeaderText(RowSectionType.Header, grid.DataLayout))
        Assert.Equal("Table Rows", grid.GetSectionHeaderText(RowSectionType.Repeater, grid.DataLayout))
        Assert.Equal("Table Columns", grid.GetSectionHeaderText(RowSectionType.Repeater, gallery))
        Assert.Equal("Footings", grid.GetSectionHeaderText(RowSectionType.Totals, grid.DataLayout))
        Assert.Equal("", grid.GetSectionHeaderText(RowSectionType.Others, grid.DataLayout))

        ' Both grid kinds show Header, Repeater and Totals in this order; a Panel shows only
        ' Others.
        Assert.Equal({RowSectionType.Header, RowSectionType.Repeater, RowSectionType.Totals}, grid.RowSections)
        Assert.Equal({RowSectionType.Header, RowSectionType.Repeater, RowSectionType.Totals}, gallery.LayoutManager(False, LayoutLocationType.PageLevel, DeviceSizeEnum.Web).RowSections)
        Assert.Equal({RowSectionType.Others}, Handler(LayoutType.Panel).RowSections)

        ' Of these three device sizes only StandardMobile counts as mobile; Mobile itself does
        ' not.
        Assert.True(Handler(LayoutType.Panel, DeviceSizeEnum.StandardMobile).IsMobile)
        Assert.False(Handler(LayoutType.Panel, DeviceSizeEnum.Mobile).IsMobile)
        Assert.False(Handler(LayoutType.Panel, DeviceSizeEnum.StandardTablet).IsMobile)
    End Sub

    <Fact>
    Public Sub DefaultSelectedColumnIsTheFirstGenMarkerCountedInColspans()
        ' Both grid kinds give 3: the Nothing cell takes index 0, b spans 1 and 2, so the
        ' lowercase gen marker sits at 3 and is matched ignoring case; an empty section gives 0.
        For Each grid As LayoutType In {LayoutType.TableGridRegular, LayoutType.TableGridGallery}
            Dim dl As DataLayout = Layout("g", grid, _
                Row(RowSectionType.Header, Cell("a"), Cell("b")), _
                Row(RowSectionType.Repeater, Cell(Nothing), Cell("b", "colspan", "2"), Cell("<gen:fieldvalue/>"), Cell("<GEN:Panel/>")), _
                Row(RowSectionType.Repeater, Cell("<GEN:Table/>")))
            Assert.Equal(3, dl.LayoutManager(False, LayoutLocationType.PageLevel, DeviceSizeEnum.Web).GetDefaultSelectedColumnIndex())
            Assert.Equal(0, Handler(grid).GetDefaultSelectedColumnIndex())
        Next
        ' A Panel gives 0 even with a marker in its second cell.
        Dim panel As DataLayout = Layout("p", LayoutType.Panel, Row(RowSectionType.Others, Cell("a"), Cell("<GEN:Record/>")))
        Assert.Equal(0, panel.LayoutManager(False, LayoutLocationType.PageLevel, DeviceSizeEnum.Web).GetDefaultSelectedColumnIndex())
    End Sub

End Class
