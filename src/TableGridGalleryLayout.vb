' Base for gallery-style table grids, whose two concrete subclasses differ only in the prototype
' XML file they name. It declares header, repeater and totals row sections. For the Web device
' size only, it supplies its own cell attributes for those sections, and it gives the header row a
' tch class on every size except Mobile and Tablet; all other cases go to BaseLayout.
' GetDefaultSelectedColumnIndex scans the data layout's rows for the first cell holding a GEN:
' marker and reports that cell's starting column.
Imports BaseClasses.Utils

Public MustInherit Class TableGridGalleryLayout
    Inherits BaseLayout

    ''' <summary>
    ''' A new array is built on each read, so callers may change it freely.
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
                    ' Every header column gets the same pair, whatever colIndex is.
                    Case RowSectionType.Header
                        Return New AttributeType() _
                                {New AttributeType("class", "thc"), _
                                 New AttributeType("style", "display: none")}

                    Case RowSectionType.Repeater
                        ' Columns 0 to 2 use gallerytic and column 3 onward uses galleryttc; e.g.
                        ' colIndex 2 gives gallerytic and 3 gives galleryttc, and a negative index
                        ' also takes the first branch.
                        If colIndex < 3 Then
                            Return New AttributeType() _
                                    {New AttributeType("class", "gallerytic"), _
                                     New AttributeType("style", "33%")}
                        Else
                            Return New AttributeType() _
                                    {New AttributeType("class", "galleryttc"), _
                                     New AttributeType("style", "33%")}
                        End If
                    Case RowSectionType.Totals
                        ' Only column 0 is marked as a row header; every other totals column is
                        ' right-aligned.
                        If colIndex = 0 Then
                            Return New AttributeType() _
                                    {New AttributeType("class", "galleryttl"), _
                                     New AttributeType("scope", "row")}
                        Else
                            Return New AttributeType() _
                                    {New AttributeType("class", "galleryttl"), _
                                     New AttributeType("style", "text-align:right")}
                        End If
                End Select
        End Select
        Return MyBase.GetCellAttribute(colIndex, rowType)  'all other cases
    End Function

    Public Overrides Function GetDefaultSelectedColumnIndex() As Integer
        ' 999999 marks "nothing found" and is turned into 0 before returning, so a layout without
        ' markers selects column 0.
        Dim defaultSelectedColIndex = 999999  'use a big number to mimic +infinity
        If Not Me.DataLayout Is Nothing AndAlso Not Me.DataLayout.Row Is Nothing Then
            Dim columnFound As Boolean = False
            ' Rows are scanned in order, and the loop stops after the first row that holds a
            ' marker, so later rows never lower the result.
            For Each rowCtrl As RowControl In Me.DataLayout.Row
                If Not rowCtrl Is Nothing AndAlso Not rowCtrl.Cell Is Nothing Then

                    Dim tempColumn As Integer = 0

                    ' tempColumn is the starting column of cell j, the sum of the CellSpan values
                    ' before it; e.g. spans 2, 1, 3 with the marker in the third cell give 3.
                    For j As Integer = 0 To rowCtrl.Cell.Length - 1
                        ' A match is a non-null value that, after StringUtils.InvariantUCase,
                        ' contains any of the five upper-case GEN: marker texts as a substring.
                        If (Not rowCtrl.Cell(j).Value Is Nothing _
                                AndAlso (StringUtils.InvariantUCase(rowCtrl.Cell(j).Value).Contains("GEN:FIELDVALUE") _
                                OrElse StringUtils.InvariantUCase(rowCtrl.Cell(j).Value).Contains("GEN:FIELDLABEL") _
                                OrElse StringUtils.InvariantUCase(rowCtrl.Cell(j).Value).Contains("GEN:TABLE") _
                                OrElse StringUtils.InvariantUCase(rowCtrl.Cell(j).Value).Contains("GEN:RECORD") _
                                OrElse StringUtils.InvariantUCase(rowCtrl.Cell(j).Value).Contains("GEN:PANEL"))) _
                                Then

                            ' Because the search ends at the first match, this replaces the 999999
                            ' sentinel unless the span sum has reached it.
                            If tempColumn < defaultSelectedColIndex Then
                                defaultSelectedColIndex = tempColumn
                            End If
                            columnFound = True
                            Exit For
                        End If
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
                Dim attrs(0) As AttributeType
                Select Case Me._deviceSize
                    ' Mobile and Tablet keep the base header row attributes; Web and any other
                    ' size get the single class tch.
                    Case Is = Cdf.Constants.DeviceSizeEnum.Mobile, Cdf.Constants.DeviceSizeEnum.Tablet
                        Return MyBase.GetRowAttribute(rowType)
                    Case Else
                        attrs(0) = New AttributeType("class", "tch")
                        Return attrs
                End Select
            Case Else
                Return MyBase.GetRowAttribute(rowType)
        End Select
    End Function


    Public Sub New(ByVal dataLayout As DataLayout, _
            ByVal layoutLocType As LayoutLocationType, _
            ByVal deviceSize As Cdf.Constants.DeviceSizeEnum)

        MyBase.New(dataLayout, layoutLocType, deviceSize)
    End Sub

    ''' <summary>
    ''' Fixed filter tab page name, returned to BaseLayout in place of its own value.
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
''' Gallery grid whose prototype comes from Table Grid Gallery Regular.xml; everything else is
''' inherited.
''' </summary>
Public Class TableGridGalleryRegularLayout
    Inherits TableGridGalleryLayout

    Public Sub New(ByVal dataLayout As DataLayout, _
            ByVal layoutLocType As LayoutLocationType, _
            ByVal deviceSize As Cdf.Constants.DeviceSizeEnum)

        MyBase.New(dataLayout, layoutLocType, deviceSize)
    End Sub

    Overrides Function GetPrototype() As DataLayout
        Dim prototypePath As String = SharedUtils.GetCombinedPath( _
                    "LayoutDefinition", "Prototype", "Table Grid Gallery Regular.xml")

        Return DataLayout.GetFromXML(prototypePath)
    End Function
End Class

''' <summary>
''' Same as the regular gallery except for its prototype file, Table Grid Gallery Scrolling.xml.
''' </summary>
Public Class TableGridGalleryScrollingLayout
    Inherits TableGridGalleryLayout

    Public Sub New(ByVal dataLayout As DataLayout, _
            ByVal layoutLocType As LayoutLocationType, _
            ByVal deviceSize As Cdf.Constants.DeviceSizeEnum)

        MyBase.New(dataLayout, layoutLocType, deviceSize)
    End Sub

    Overrides Function GetPrototype() As DataLayout
        Dim prototypePath As String = SharedUtils.GetCombinedPath( _
                    "LayoutDefinition", "Prototype", "Table Grid Gallery Scrolling.xml")

        Return DataLayout.GetFromXML(prototypePath)
    End Function
End Class
