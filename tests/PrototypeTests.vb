''' <summary>
''' Checks GetPrototype, which loads a starting section for a handler: each layout type yields one
''' of its own type with rows and cells, a gallery's rows come as header, repeater, totals, and the
''' root and blank panel prototypes vary with IsMaster and device size.
''' </summary>
Public Class PrototypeTests

    <Fact>
    Public Sub EachHandlerLoadsAPrototypeOfItsOwnType()
        For Each type As LayoutType In [Enum].GetValues(GetType(LayoutType))
            Dim prototype As DataLayout = Handler(type).GetPrototype()
            Assert.Equal(type, prototype.Type)
            Assert.True(prototype.HasRowAndCell())
        Next
        ' A gallery prototype has exactly these three rows in this order.
        Assert.Equal(New RowSectionType() {RowSectionType.Header, RowSectionType.Repeater, RowSectionType.Totals}, _
                     Handler(LayoutType.TableGridGallery).GetPrototype().Row.Select(Function(r) r.Type))
    End Sub

    <Fact>
    Public Sub RootPrototypeFollowsIsMaster()
        Dim root As New DataLayout("root", LayoutType.RootLayout)
        ' The first LayoutManager argument picks the master or standard root prototype.
        Assert.Equal("Master Page Root", root.LayoutManager(True, LayoutLocationType.PageLevel, DeviceSizeEnum.Web).GetPrototype().Name)
        Assert.Equal("Standard Page Root", root.LayoutManager(False, LayoutLocationType.PageLevel, DeviceSizeEnum.Web).GetPrototype().Name)
    End Sub

    <Fact>
    Public Sub BlankPanelPrototypeFollowsDeviceSize()
        ' StandardMobile and StandardTablet get blank panels of their own; Mobile falls back to
        ' the plain empty panel.
        Assert.Equal("Empty Panel Mobile", Handler(LayoutType.BlankPanel, DeviceSizeEnum.StandardMobile).GetPrototype().Name)
        Assert.Equal("Empty Panel Tablet", Handler(LayoutType.BlankPanel, DeviceSizeEnum.StandardTablet).GetPrototype().Name)
        Assert.Equal(SectionNameType.EmptyPanel.ToString(), Handler(LayoutType.BlankPanel, DeviceSizeEnum.Mobile).GetPrototype().Name)
    End Sub

End Class
