' Base for standard table grids, extended by the regular and scrolling variants, which differ only
' in their prototype file. It declares header, repeater and totals row sections. It maps each cell
' to CSS class and style attributes chosen by device size, section and column index: Web uses
' distinct classes per column band, while Mobile and Tablet each use one shared class. Header rows
' get class tch except on Mobile and Tablet, and every unmatched case goes to BaseLayout. The
' default selected column is the starting column of the first cell carrying a GEN: marker, found
' by the same scan the gallery grid uses.
Imports BaseClasses.Utils

Public MustInherit Class TableGridLayout
    Inherits BaseLayout

    ''' <summary>
    ''' Same three sections as the gallery grid, in header, repeater, totals order, returned as a
    ''' fresh array on each call.
    ''' </summary>
    Public Overrides ReadOnly Property RowSections() As RowSectionType()
        Get
            Return New RowSectionType() {RowSectionType.Header, _
                                         RowSectionType.Repeater, _
                                         RowSectionType.Totals}
        End Get
    End Property

    Public Overrides Function GetCellAttribute(ByVal colIndex As Integer, _
            ByVal rowType As RowSectionType) As AttributeType()
        'return other attributes according to the device size
        Select Case Me._deviceSize
            Case Cdf.Constants.DeviceSizeEnum.Web
                Select Case rowType
                    Case RowSectionType.Header
                        ' Web header bands: columns 0 to 3 get thcnb, column 4 gets thcwb with
                        ' zero padding, and column 5 onward gets thc with scope col; e.g. colIndex
                        ' 4 fails < 4 and passes < 5.
                        If colIndex < 4 Then
                            Return New AttributeType() _
                                    {New AttributeType("class", "thcnb")}
                        ElseIf colIndex < 5 Then  ' this is meaningless but to be compatible with the old css
                            Return New AttributeType() _
                             {New AttributeType("class", "thcwb"), _
                              New AttributeType("style", "padding:0px;vertical-align:middle;")}
                        Else
                            Return New AttributeType() _
                                    {New AttributeType("class", "thc"), _
                                     New AttributeType("scope", "col")}
                        End If
                    Case RowSectionType.Repeater
                        ' Web body bands: columns 0 to 2 get ticnb marked as row headers, column 3
                        ' gets ticwb, and column 4 onward gets ttc.
                        If colIndex < 3 Then
                            Return New AttributeType() _
                              {New AttributeType("class", "ticnb"), _
                               New AttributeType("scope", "row")}
                        ElseIf colIndex < 4 Then  ' this is meaningless but to be compatible with the old css
                            Return New AttributeType() _
                                    {New AttributeType("class", "ticwb")}
                        Else
                            Return New AttributeType() _
                                    {New AttributeType("class", "ttc")}
                        End If
                    Case RowSectionType.Totals
                        ' SharedUtils.IsModernFamily is checked before the column index, so when
                        ' it returns True every totals column gets tableCellValue and the column 0
                        ' rule is skipped.
                        If SharedUtils.IsModernFamily() Then
                            Return New AttributeType() _
                               {New AttributeType("class", "tableCellValue")}
                        ElseIf colIndex = 0 Then
                            Return New AttributeType() _
                                    {New AttributeType("class", "ttc"), _
                                     New AttributeType("scope", "row")}
                        Else
                            Return New AttributeType() _
                                    {New AttributeType("class", "ttc"), _
                                     New AttributeType("style", "text-align:right")}
                        End If
                End Select
            Case Cdf.Constants.DeviceSizeEnum.Mobile
                Select Case rowType
                    ' Mobile ignores colIndex for headers: every column gets mobileTableCell with
                    ' scope col.
                    Case RowSectionType.Header
                        Return New AttributeType() _
                                {New AttributeType("class", "mobileTableCell"), _
                                 New AttributeType("scope", "col")}
                    Case RowSectionType.Repeater
                        ' Only columns 0 to 2 get scope row; the next two branches return the same
                        ' single class, so column 3 and column 9 come back alike.
                        If colIndex < 3 Then
                            Return New AttributeType() _
                              {New AttributeType("class", "mobileTableCell"), _
                               New AttributeType("scope", "row")}
                        ElseIf colIndex < 4 Then  ' this is meaningless but to be compatible with the old css
                            Return New AttributeType() _
                                    {New AttributeType("class", "mobileTableCell")}
                        Else
                            Return New AttributeType() _
                                    {New AttributeType("class", "mobileTableCell")}

                        End If
                    Case RowSectionType.Totals
                        ' Mobile totals bands: columns 0 and 1 get the class only, column 2 is
                        ' marked as a row header, and column 3 onward is right- and top-aligned;
                        ' e.g. colIndex 2 fails < 2 and passes < 3.
                        If colIndex < 2 Then
                            Return New AttributeType() _
                                    {New AttributeType("class", "mobileTableCell")}
                        ElseIf colIndex < 3 Then  ' this is meaningless but to be compatible with the old css
                            Return New AttributeType() _
                                    {New AttributeType("class", "mobileTableCell"), _
                                     New AttributeType("scope", "row") _
                                     }
                        Else
                            Return New AttributeType() _
                                    {New AttributeType("class", "mobileTableCell"), _
                                     New AttributeType("style", "text-align:right;vertical-align:top") _
                                     }
                        End If
                End Select
            Case Cdf.Constants.DeviceSizeEnum.Tablet
                ' Tablet uses the same column bands as Mobile, with tabletTableCell in place of
                ' mobileTableCell.
                Select Case rowType
                    Case RowSectionType.Header
                        Return New AttributeType() _
                                {New AttributeType("class", "tabletTableCell"), _
                                 New AttributeType("scope", "col")}
                    Case RowSectionType.Repeater
                        If colIndex < 3 Then
                            Return New AttributeType() _
                              {New AttributeType("class", "tabletTableCell"), _
                               New AttributeType("scope", "row")}
                        ElseIf colIndex < 4 Then  ' this is meaningless but to be compatible with the old css
                            Return New AttributeType() _
                                    {New AttributeType("class", "tabletTableCell")}
                        Else
                            Return New AttributeType() _
                                    {New AttributeType("class", "tabletTableCell")}

                        End If
                    Case RowSectionType.Totals
                        ' On Tablet the row header in totals is column 2, not column 0 as on Web.
                        If colIndex < 2 Then
                            Return New AttributeType() _
                                    {New AttributeType("class", "tabletTableCell")}
                        ElseIf colIndex < 3 Then  ' this is meaningless but to be compatible with the old css
                            Return New AttributeType() _
                                    {New AttributeType("class", "tabletTableCell"), _
                                     New AttributeType("scope", "row") _
                                     }
                        Else
                            Return New AttributeType() _
                                    {New AttributeType("class", "tabletTableCell"), _
                                     New AttributeType("style", "text-align:right;vertical-align:top") _
                                     }
                        End If
                End Select
        End Select
        Return MyBase.GetCellAttribute(colIndex, rowType)
    End Function

    Public Overrides Function GetDefaultSelectedColumnIndex() As Integer
        ' Same sentinel as the gallery grid: 999999 means no marker was found and is returned as
        ' 0.
        Dim defaultSelectedColIndex = 999999  'use a big number to mimic +infinity
        If Not Me.DataLayout Is Nothing AndAlso Not Me.DataLayout.Row Is Nothing Then
            Dim columnFound As Boolean = False
            ' Only the first row containing a marker decides the result; the outer loop exits
            ' right after it.
            For Each rowCtrl As RowControl In Me.DataLayout.Row
                If Not rowCtrl Is Nothing AndAlso Not rowCtrl.Cell Is Nothing Then

                    Dim tempColumn As Integer = 0

                    ' Walks cells left to right adding each CellSpan, so the result is a column
                    ' position, not a cell index; e.g. spans 1, 1, 2, 1 with the marker in the
                    ' fourth cell give 4.
                    For j As Integer = 0 To rowCtrl.Cell.Length - 1
                        ' A null Value is skipped without matching. Otherwise the value from
                        ' StringUtils.InvariantUCase is searched for any of the five GEN: marker
                        ' texts as a substring.
                        If (Not rowCtrl.Cell(j).Value Is Nothing _
                                AndAlso (StringUtils.InvariantUCase(rowCtrl.Cell(j).Value).Contains("GEN:FIELDVALUE") _
                                OrElse StringUtils.InvariantUCase(rowCtrl.Cell(j).Value).Contains("GEN:FIELDLABEL") _
                                OrElse StringUtils.InvariantUCase(rowCtrl.Cell(j).Value).Contains("GEN:TABLE") _
                                OrElse StringUtils.InvariantUCase(rowCtrl.Cell(j).Value).Contains("GEN:RECORD") _
                                OrElse StringUtils.InvariantUCase(rowCtrl.Cell(j).Value).Contains("GEN:PANEL"))) _
                                Then

                            If tempColumn < defaultSelectedColIndex Then
                                defaultSelectedColIndex = tempColumn
                            End If
                            columnFound = True
                            Exit For
                        End If
                        ' Runs only for cells that did not match, so the matching cell's own span
                        ' is never added.
                        tempColumn = tempColumn + rowCtrl.Cell(j).CellSpan
                    Next  ' for each cell end
                End If  ' if cell is not nothing end
                If columnFound Then Exit For
            Next  ' for each row end
        End If

        If defaultSelectedColIndex = 999999 Then Return 0

        Return defaultSelectedColIndex
    End Function

    Overrides Function GetRowAttribute(ByVal rowType As RowSectionType) As AttributeType()
        Select Case rowType
            Case RowSectionType.Header
                ' Single-slot array, filled only when the header row gets the tch class.
                Dim attrs(0) As AttributeType
                Select Case Me._deviceSize
                    ' Mobile and Tablet header rows take the base attributes; Web and any other
                    ' size get class tch alone.
                    Case Is = Cdf.Constants.DeviceSizeEnum.Mobile, Cdf.Constants.DeviceSizeEnum.Tablet
                        Return MyBase.GetRowAttribute(rowType)
                    Case Else
                        attrs(0) = New AttributeType("class", "tch")
                        Return attrs
                End Select
            Case Else
                ' Repeater, Totals and Others rows always use the base row attributes.
                Return MyBase.GetRowAttribute(rowType)
        End Select
    End Function

    Public Sub New(ByVal dataLayout As DataLayout, _
            ByVal layoutLocType As LayoutLocationType, _
            ByVal deviceSize As Cdf.Constants.DeviceSizeEnum)

        MyBase.New(dataLayout, layoutLocType, deviceSize)
    End Sub

    ''' <summary>
    ''' Same fixed filter and button tab page names as the gallery grid, returned in place of
    ''' BaseLayout's values.
    ''' </summary>
    Protected Overrides ReadOnly Property FiltersTabPage() As String
        Get
            Return "AboveColumnFilters"
        End Get
    End Property

    Protected Overrides ReadOnly Property ButtonsTabPage() As String
        Get
            Return "RowButtons"
        End Get
    End Property

End Class

''' <summary>
''' Plain table grid; all behaviour comes from TableGridLayout except the prototype, read from Table
''' Grid Regular.xml.
''' </summary>
Public Class TableGridRegularLayout
    Inherits TableGridLayout

    Public Sub New(ByVal dataLayout As DataLayout, _
            ByVal layoutLocType As LayoutLocationType, _
            ByVal deviceSize As Cdf.Constants.DeviceSizeEnum)

        MyBase.New(dataLayout, layoutLocType, deviceSize)
    End Sub

    Overrides Function GetPrototype() As DataLayout
        Dim prototypePath As String = SharedUtils.GetCombinedPath( _
                    "LayoutDefinition", "Prototype", "Table Grid Regular.xml")

        Return DataLayout.GetFromXML(prototypePath)
    End Function

End Class

''' <summary>
''' Scrolling table grid, identical to the regular one apart from its prototype file, Table Grid
''' Scrolling.xml.
''' </summary>
Public Class TableGridScrollingLayout
    Inherits TableGridLayout

    Public Sub New(ByVal dataLayout As DataLayout, _
            ByVal layoutLocType As LayoutLocationType, _
            ByVal deviceSize As Cdf.Constants.DeviceSizeEnum)

        MyBase.New(dataLayout, layoutLocType, deviceSize)
    End Sub

    Overrides Function GetPrototype() As DataLayout
        Dim prototypePath As String = SharedUtils.GetCombinedPath( _
                    "LayoutDefinition", "Prototype", "Table Grid Scrolling.xml")

        Return DataLayout.GetFromXML(prototypePath)
    End Function
End Class
