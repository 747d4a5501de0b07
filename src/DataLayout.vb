Imports System.ComponentModel

''' <summary>
''' Serialized with XmlSerializer: each entry of Row is written as a repeated "Row" element with no
''' wrapper, while TableAttributes is wrapped and holds "Attribute" items. Private fields such as
''' the cached layout handler are not written.
''' </summary>
<Serializable(), _
System.ComponentModel.DesignerCategory("code"), _
System.Diagnostics.DebuggerStepThrough(), _
System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
Public Class DataLayout
    Private prologField As DataType
    Private rowField() As RowControl
    Private epilogField As DataType
    Private tableAttributesField() As AttributeType
    Private nameField As String
    Private typeField As LayoutType
    Private panelControlNameField As String

    ''' <summary>
    ''' constructor
    ''' </summary>
    Public Sub New()
        MyBase.New()
        ' XmlSerializer builds the object through this constructor, so a layout read from XML with
        ' no Type attribute keeps Panel.
        typeField = LayoutType.Panel
        ' Starting at "" matches the DefaultValue("") on PanelControlName, so an empty name is
        ' left out of the XML and reads back as "" rather than Nothing.
        panelControlNameField = ""
    End Sub


    ''' <summary>
    ''' Row of Prolog
    ''' </summary>
    Public Property Prolog() As DataType
        Get
            Return prologField
        End Get
        Set(ByVal value As DataType)
            prologField = value
        End Set
    End Property

    ''' <summary>
    ''' Row of table
    ''' </summary>
    <System.Xml.Serialization.XmlElement("Row")> _
    Public Property Row() As RowControl()
        Get
            Return rowField
        End Get
        Set(ByVal value As RowControl())
            rowField = value
        End Set
    End Property

    ''' <summary>
    ''' Row of Epilog
    ''' </summary>
    Public Property Epilog() As DataType
        Get
            Return epilogField
        End Get
        Set(ByVal value As DataType)
            epilogField = value
        End Set
    End Property

    ''' <summary>
    ''' attribute of table tag( ie.. table width = 100 table height=100 )
    ''' </summary>
    <System.Xml.Serialization.XmlArrayItemAttribute("Attribute", IsNullable:=False)> _
    Public Property TableAttributes() As AttributeType()
        Get
            Return tableAttributesField
        End Get
        Set(ByVal value As AttributeType())
            tableAttributesField = value
        End Set
    End Property

    ''' <summary>
    ''' get set the layout node name(layout header)
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute()> _
    Public Property Name() As String
        Get
            Return nameField
        End Get
        Set(ByVal value As String)
            nameField = value
        End Set
    End Property

    ''' <summary>
    ''' get set the layout type (table, grid,...)
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(), System.ComponentModel.DefaultValue(LayoutType.Panel)> _
    Public Property Type() As LayoutType
        Get
            Return typeField
        End Get
        Set(ByVal value As LayoutType)
            typeField = value
        End Set
    End Property

    ''' <summary>
    ''' set/get panel control name
    ''' </summary>
    <System.Xml.Serialization.XmlAttributeAttribute(), System.ComponentModel.DefaultValue("")> _
    Public Property PanelControlName() As String
        Get
            Return panelControlNameField
        End Get
        Set(ByVal value As String)
            panelControlNameField = value
        End Set
    End Property

    ''' <summary>
    ''' Create a dataLayout with the name and layout type.
    ''' </summary>
    ''' <param name="name"></param>
    ''' <param name="type"></param>
    Public Sub New(ByVal name As String, ByVal type As LayoutType)
        ' This constructor does not run the parameterless one, so PanelControlName stays Nothing
        ' here instead of "".
        Me.Type = type
        Me.Name = name
    End Sub

    ''' <summary>
    ''' Get a collection of all the cells of this DataLayout.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetAllCell() As ArrayList

        ' Cells are flattened in row order, then left to right. If Row is Nothing, an empty list
        ' is returned.
        Dim allCells As New ArrayList

        'loop each Row
        If (Not (Row) Is Nothing) Then
            For Each currentRow As RowControl In Row

                Dim currentLayoutColumns() As ColumnControl = currentRow.Cell

                'make sure row is not null
                If Not currentLayoutColumns Is Nothing Then
                    allCells.AddRange(currentLayoutColumns)
                End If
            Next
        End If

        Return allCells
    End Function

    ''' <summary>
    ''' Get the rows of this DataLayout that have the given row type.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetRowsByType(ByVal rowType As RowSectionType) As RowControl()

        Dim returnArr As New ArrayList
        ' Row must not be Nothing, because iterating it would throw. If no row matches, an empty
        ' array is returned.
        For Each currentRow As RowControl In Row

            If currentRow.Type = rowType Then
                returnArr.Add(currentRow)
            End If
        Next
        Return returnArr.ToArray(GetType(RowControl))
    End Function

    ''' <summary>
    ''' Get a subDataLayout for a specified rowType
    ''' </summary>
    ''' <param name="rowType"></param>
    ''' <returns></returns>
    Public Function GetSubDataLayoutByRowType(ByVal rowType As RowSectionType) As DataLayout
        ' The rows are shared, not copied, so changing them through the sub-layout also changes
        ' this layout.
        Dim rows() As RowControl = GetRowsByType(rowType)
        Dim subDataLayout As New DataLayout
        ' Only Row is set. Name, TableAttributes, Prolog and Epilog are left unset, and Type stays
        ' Panel whatever this layout's type is.
        subDataLayout.Row = rows
        Return subDataLayout
    End Function

    ''' <summary>
    ''' Returns true if obj1 and obj2 are Equal, otherwise it returns false.
    ''' </summary>
    ''' <param name="obj1"></param>
    ''' <param name="obj2"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function IsEquals(ByVal obj1() As DataLayout, ByVal obj2() As DataLayout) As Boolean
        ' If either array is Nothing the result is False, even when both are Nothing.
        If Not obj1 Is Nothing AndAlso Not obj2 Is Nothing Then

            If obj1.Length = obj2.Length Then
                For i As Integer = 0 To obj1.Length - 1
                    ' Equality means identical serialized XML at the same index, so the order of
                    ' the arrays matters and every serialized property counts. No element may be
                    ' Nothing.
                    If obj1(i).GetXMLString() <> obj2(i).GetXMLString() Then
                        Return False
                    End If
                Next
                Return True
            End If

        End If
        Return False
    End Function

    ''' <summary>
    ''' create a DataLayout from the input file path.
    ''' </summary>
    ''' <param name="path"></param>
    ''' <returns></returns>
    Public Shared Function GetFromXML(ByVal path As String) As DataLayout
        Dim tp As System.IO.TextReader
        Dim dl As DataLayout
        Dim xmlSer As System.Xml.Serialization.XmlSerializer

        xmlSer = New System.Xml.Serialization.XmlSerializer(GetType(DataLayout))
        tp = New System.IO.StreamReader(path)
        Try
            dl = CType(xmlSer.Deserialize(tp), DataLayout)
        Finally
            tp.Close()
        End Try

        Return dl
    End Function

    ''' <summary>
    ''' Returns the string representation of the current DataLayout object.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetXMLString() As String
        Dim xml As String
        Dim sw As System.IO.StringWriter
        Dim xmlSer As System.Xml.Serialization.XmlSerializer

        xmlSer = New System.Xml.Serialization.XmlSerializer(GetType(DataLayout))
        sw = New System.IO.StringWriter
        ' StringWriter reports UTF-16, so the XML declaration in this string names utf-16.
        xmlSer.Serialize(sw, Me)
        xml = sw.ToString()
        sw.Close()

        Return xml
    End Function

    ''' <summary>
    ''' Determine whether this DataLayout obj has anything on it or not.
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function HasNoEmptyCell() As Boolean

        ' A layout with no rows counts as empty and returns True. The result is False as soon as
        ' any cell holds non-blank text.
        If (Me.Row Is Nothing) OrElse (Me.Row.Length = 0) Then
            Return True
        End If

        For Each currentRow As RowControl In Me.Row
            For Each column As ColumnControl In currentRow.Cell
                ' Each row's Cell and each cell's Value must be non-null here, because Trim is
                ' called on Value.
                If column.Value.Trim() <> "" Then
                    Return False
                End If
            Next
        Next
        Return True
    End Function

    ''' <summary>
    ''' For base layout, if the number of rows is greater than 0 and first cell on any row has more than 0 columns return true else false
    ''' </summary>
    ''' <returns></returns>
    Public Function HasRowAndCell() As Boolean
        ' When the condition fails, the function falls through and returns the Boolean default,
        ' False.
        If Me.Row IsNot Nothing AndAlso Me.Row.Length > 0 AndAlso Me.Row(0).Cell IsNot Nothing AndAlso Me.Row(0).Cell.Length > 0 Then
            Return True
        End If
    End Function

    ''' <summary>
    ''' add attribute of table tag(ie. table width = 100 table height = 100)
    ''' </summary>
    ''' <param name="attributeName">The attribute Name to add.</param>
    ''' <param name="attributeValue">The attribute Value to add.</param>
    ''' <remarks></remarks>
    Public Sub AddAttribute(ByVal attributeName As String, ByVal attributeValue As String)
        'create a attributeType and sets its properties accordingly
        Dim newAttribute As New AttributeType()
        newAttribute.Name = attributeName
        newAttribute.AttributeValue = attributeValue

        'adds the new attribute to the record control
        Dim attributes As New ArrayList
        If Not Me.TableAttributes Is Nothing Then attributes.AddRange(Me.TableAttributes)

        ' The attribute is appended without a duplicate check. A second attribute with the same
        ' name adds another entry, and name lookups stop at the first one.
        attributes.Add(newAttribute)
        Me.TableAttributes = CType(attributes.ToArray(GetType(AttributeType)), AttributeType())
    End Sub

    Public Sub RemoveAttribute(ByVal attributeName As String, ByVal attributeValue As String)
        If Not Me.TableAttributes Is Nothing AndAlso Me.TableAttributes.Length <> 0 Then

            'Make sure this attribute name and value exists.
            Dim attributeExists As Boolean = False
            For Each attrib As AttributeType In Me.TableAttributes
                ' Names are compared case-insensitively. Every existing attribute must have a
                ' non-null Name.
                If attrib.Name.ToLowerInvariant() = attributeName.ToLowerInvariant() Then
                    ' Only the first attribute whose name matches decides the outcome. If a value
                    ' is given and differs from it, nothing is removed, even when a later
                    ' attribute with the same name has that value. A Nothing or empty value
                    ' matches on name alone.
                    If String.IsNullOrEmpty(attributeValue) OrElse attrib.AttributeValue.ToLowerInvariant() = attributeValue.ToLowerInvariant() Then
                        attributeExists = True
                        Exit For
                    Else
                        attributeExists = False
                        Exit For
                    End If
                End If
            Next

            If attributeExists Then
                ' The attribute exists.  Remove it.
                Dim array As New ArrayList
                array.AddRange(Me.TableAttributes)
                Dim removed As Boolean = False
                Dim attrib As AttributeType = Nothing
                ' Only the first attribute with a matching name is removed, whatever its value.
                For Each attrib In array
                    If attrib.Name.ToLowerInvariant() = attributeName.ToLowerInvariant() Then
                        removed = True
                        Exit For
                    End If
                Next
                If removed Then
                    array.Remove(attrib)
                    Me.TableAttributes = CType(array.ToArray(GetType(AttributeType)), AttributeType())
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' add the array of rowControl to Row
    ''' </summary>
    ''' <param name="rows"></param>
    Public Sub AddRows(ByVal rows() As RowControl)
        'adds the new row to the layout
        Dim rowArrayList As New ArrayList
        If Not Me.Row Is Nothing Then rowArrayList.AddRange(Me.Row)

        ' rows must not be Nothing, because ArrayList.AddRange throws ArgumentNullException for
        ' it.
        rowArrayList.AddRange(rows)
        Me.Row = CType(rowArrayList.ToArray(GetType(RowControl)), RowControl())
    End Sub

    ''' <summary>
    ''' Get the number of Block for level 0 Layout which contains one row.
    ''' This property will take colspan into account.
    ''' </summary>
    ''' <returns></returns>
    Public Function GetNumOfBlockInRow() As Integer
        'make sure there is at least one row and one cell
        If Row Is Nothing OrElse Row.Length = 0 OrElse Row(0).Cell Is Nothing OrElse Row(0).Cell.Length = 0 Then
            Return 0
        End If

        Dim noCol As Integer = 0
        Dim dataCtrlCol As ColumnControl

        'compute the sum of all the column Span.
        ' Sum of Colspans => Each RowSection of a Row should have the same Colspan, otherwise you have got wrong layout
        ' For more details see the Documentation for GetNumberOfBlock()
        For Each dataCtrlCol In Row(0).Cell
            ' The width is taken from the first row in colspan units. For example, cells with
            ' colspan 2, 1 and 1 give 4. The lookup of "colspan" is case-sensitive, so a cell
            ' named "ColSpan" counts as 1.
            noCol += AttributeType.GetAttributeIntValue(dataCtrlCol.CellAttributes, "colspan", 1)
        Next

        '********************************************************************************
        If (Type = LayoutType.TableGridGallery OrElse Type = LayoutType.TableGridGalleryWithScrolling) Then
            ' Gallery layouts return their own sum here and never reach the noBlock/noCol path
            ' below.
            Dim total As Integer = 0
            For Each galleryRow As RowControl In Row               ' Row Loop
                Dim totalRowsOccupied As Integer = 0
                Dim totalTds As Integer = 0
                For Each galleryCell As ColumnControl In galleryRow.Cell      ' Cell Loop
                    Dim colspan As Integer = 1
                    Dim rowspan As Integer = 1
                    If galleryCell.HasAttribute("colspan") Then
                        colspan = AttributeType.GetAttributeIntValue(galleryCell.CellAttributes, "colspan", 1)
                    End If
                    If galleryCell.HasAttribute("rowspan") Then
                        rowspan = AttributeType.GetAttributeIntValue(galleryCell.CellAttributes, "rowspan", 1)
                    End If
                    ' The area is colspan times rowspan, so a cell with colspan 2 and rowspan 3
                    ' occupies 6 blocks.
                    totalRowsOccupied += colspan * rowspan
                    totalTds += AttributeType.GetAttributeIntValue(galleryCell.CellAttributes, "colspan", 1)
                Next
                ' "/" is floating-point division, and the running total is rounded to an Integer
                ' after each row. For example, cells (colspan 2, rowspan 3) and (colspan 1) give
                ' (6 + 1) / 3 = 2.33, which adds 2. A row with no cells gives 0 / 0, which cannot
                ' convert to Integer and throws.
                total = total + ((totalRowsOccupied / totalTds))   ' summation of totalRowsOccupied/totalTds for every row 
            Next
            Return total
            '********************************************************************************
            ' END - Special code for multiple-row grid view , To find out NumOfBlockInRow
            '********************************************************************************
        End If

        ' For all layouts except Grid Report With Multiple rows Layout enter below code
        Dim noBlock As Integer = GetNumberOfBlock()
        ' CInt rounds half to even. For example, 10 blocks / width 4 = 2.5 gives 2, and 14 / 4 =
        ' 3.5 gives 4.
        Dim noRow As Integer = CInt(noBlock / noCol)

        Return noRow
    End Function

    ''' <summary>
    ''' Gets the number of blocks in this layout or rather the entire grid. This includes the number of visible and hidden blocks.
    ''' </summary>
    ''' <returns>A integer value (the number of blocks in this table)</returns>
    ''' <remarks>This method handles:
    ''' <list type="bullet">
    ''' <item>Cell spanning considering ColSpan and RowSpan</item>
    ''' </list></remarks>
    Public Function GetNumberOfBlock() As Integer

        ' Count the total number of blocks in the grid.  Cell spanning considers ColSpan and RowSpan.  
        ' **** Visibility Does not Play Role here because Even Hidden Controls Takes space in Grid ****

        Dim noBlock As Integer = 0
        ' Row and every row's Cell must be non-null here. There is no guard against Nothing.
        Dim dataCtrlRow As RowControl
        Dim dataCtrlCell As ColumnControl

        'For each data control cell
        For Each dataCtrlRow In Row
            For Each dataCtrlCell In dataCtrlRow.Cell

                'This control is taking some space
                Dim rowspan As Integer = 1
                Dim colspan As Integer = 1
                If (dataCtrlCell.HasAttribute("colspan")) Then
                    colspan = AttributeType.GetAttributeIntValue(dataCtrlCell.CellAttributes, "colspan", 1)
                End If
                If (dataCtrlCell.HasAttribute("rowspan")) Then
                    rowspan = AttributeType.GetAttributeIntValue(dataCtrlCell.CellAttributes, "rowspan", 1)
                End If
                ' For example, 3 rows of 4 single cells give 12, and one cell with colspan 2 and
                ' rowspan 2 adds 4.
                noBlock += colspan * rowspan
            Next
        Next
        Return noBlock
    End Function

    ''' <summary>
    ''' Returns the number of blocks in this layout's specified section or rather the entire grid. This includes the number of visible and hidden blocks.
    ''' </summary>
    ''' <returns>A integer value (the number of blocks in this table)</returns>
    ''' <remarks>This method handles:
    ''' <list type="bullet">
    ''' <item>Cell spanning considering ColSpan and RowSpan</item>
    ''' <item>Consider Row Types</item>
    ''' <item>Does not consider other special sections</item>
    ''' </list></remarks>
    Public Function GetNumOfBlockInRowForSection(ByVal rowSection As RowSectionType) As Integer
        'make sure there is at least one row and one cell
        If Row Is Nothing OrElse Row.Length = 0 OrElse Row(0).Cell Is Nothing OrElse Row(0).Cell.Length = 0 Then
            Return 0
        End If

        Dim noCol As Integer = 0
        Dim dataCtrlCol As ColumnControl

        'compute the sum of all the column Span.
        For Each dataCtrlCol In Row(0).Cell
            ' This is the width of the first row, whatever its section. Gallery types replace it
            ' below.
            noCol += AttributeType.GetAttributeIntValue(dataCtrlCol.CellAttributes, "colspan", 1)
        Next

        'Get the col span of all the cells in the section for this row - for special cases like Grid Report With Multiple rows
        'ASSUMPTION -> Irrespective of the number of columns, the number of columns of a grid view (With Multiple rows) will be same for all the rows
        If (Type = LayoutType.TableGridGallery OrElse Type = LayoutType.TableGridGalleryWithScrolling) Then

            ' If no row has the requested section, the width stays 0. Both counts are then 0, and
            ' 0 / 0 cannot convert to Integer, so the division below throws.
            noCol = 0
            For Each dataCtrlRow As RowControl In Row
                ' Only the first row of the section sets the width, and later rows of that section
                ' are assumed to be the same width.
                If (dataCtrlRow.Type = rowSection) Then
                    ' DEVNOTE: Inner loop : Cell Loop begins 
                    For Each dataCtrlCell As ColumnControl In dataCtrlRow.Cell
                        noCol += AttributeType.GetAttributeIntValue(dataCtrlCell.CellAttributes, "colspan", 1)
                    Next
                    ' DEVNOTE: Inner loop :Cell Loop ends 

                    Exit For
                End If
            Next

        End If

        Dim noBlock As Integer = GetNumOfBlockInSection(rowSection)
        ' This uses the same half-to-even rounding as GetNumOfBlockInRow. For example, 9 blocks /
        ' width 2 = 4.5 gives 4.
        Dim noRow As Integer = CInt(noBlock / noCol)

        Return noRow
    End Function

    ''' <summary>
    ''' Get the number of Block within a column.  This column is represented as
    ''' a ArrayList of RowControl.  The number of block in the column is the number
    ''' of rows in the which the column consists of.
    ''' </summary>
    ''' <returns>integer (the number of block in the column).</returns>
    Public Function GetNumOfBlockInCol(Optional ByVal rw As RowControl = Nothing) As Integer
        ' Cell count does not match the colspan count in a row!!
        ' Hence cells should be counted, but instead the col span counts should be added
        Dim noBlock As Integer = 0

        ' When a row is given, only that row's colspan sum is returned and this layout's rows are
        ' not touched.
        If Not IsNothing(rw) Then
            'For all cells from left to right
            For Each dataCtrlCell As ColumnControl In rw.Cell

                'This cell is taking one unit out of the table width
                noBlock += AttributeType.GetAttributeIntValue(dataCtrlCell.CellAttributes, "colspan", 1)
            Next

            Return noBlock
        End If

        ' With no row given, the first row is used, so Row must hold at least one row whose Cell
        ' is set.
        For Each dataCtrlCell As ColumnControl In Me.Row(0).Cell

            'This cell is taking one unit out of the table width
            noBlock += AttributeType.GetAttributeIntValue(dataCtrlCell.CellAttributes, "colspan", 1)
        Next

        Return noBlock

    End Function

    ''' <summary>
    ''' Get the number of Block within a column.  This column is represented as
    ''' a ArrayList of RowControl.  The number of block in the column is the number
    ''' of rows in the which the column consists of.
    ''' </summary>
    ''' <returns>integer (the number of block in the column).</returns>
    Public Function GetNumOfBlockInColForGallery(Optional ByVal rw As RowControl = Nothing) As Integer
        ' Cell count does not match the colspan count in a row!!
        ' Hence cells should be counted, but instead the col span counts should be added
        Dim noBlock As Integer = 0

        If Not IsNothing(rw) Then
            'For all cells from left to right
            For Each dataCtrlCell As ColumnControl In rw.Cell

                'This cell is taking one unit out of the table width
                noBlock += AttributeType.GetAttributeIntValue(dataCtrlCell.CellAttributes, "colspan", 1)
            Next
        End If

        ' Unlike GetNumOfBlockInCol, this returns 0 when no row is given rather than falling back
        ' to the first row.
        Return noBlock
    End Function

    ''' <summary>
    ''' Gets the number of blocks in this layout or rather the entire grid. This includes the number 
    ''' of visible and hidden blocks of the specified sectionType.
    ''' </summary>
    ''' <returns>A integer value (the number of blocks in this table)</returns>
    ''' <remarks>This method handles:
    ''' <list type="bullet">
    ''' <item>Cell spanning considering ColSpan and RowSpan</item>
    ''' <item>Consider Row Types</item>
    ''' </list></remarks>
    Public Function GetNumOfBlockInSection(ByVal rowSection As RowSectionType) As Integer


        ' Count the total number of blocks of the given row section.  Cell spanning considers ColSpan and RowSpan.  
        ' **** Visibility Does not Play Role here because Even Hidden Controls Takes space in Grid ****

        Dim noBlock As Integer = 0
        Dim dataCtrlRow As RowControl
        Dim dataCtrlCell As ColumnControl

        'For each data control cell
        For Each dataCtrlRow In Row
            ' Rows of other sections are skipped completely, so their rowspans do not count toward
            ' this section.
            If (dataCtrlRow.Type = rowSection) Then
                For Each dataCtrlCell In dataCtrlRow.Cell

                    'This control is taking some space
                    Dim rowspan As Integer = 1
                    Dim colspan As Integer = 1
                    If (dataCtrlCell.HasAttribute("colspan")) Then
                        colspan = AttributeType.GetAttributeIntValue(dataCtrlCell.CellAttributes, "colspan", 1)
                    End If
                    If (dataCtrlCell.HasAttribute("rowspan")) Then
                        rowspan = AttributeType.GetAttributeIntValue(dataCtrlCell.CellAttributes, "rowspan", 1)
                    End If
                    ' For example, 2 rows of 3 single cells in the section give 6.
                    noBlock += colspan * rowspan
                Next
            End If
        Next
        Return noBlock
    End Function

    ''' <summary>
    ''' The handler is built once, on the first LayoutManager call. It is not copied by Clone and
    ''' not serialized.
    ''' </summary>
    Private _layoutMgr As BaseLayout

    ''' <summary>
    ''' This method will return a layout with the correct internal structure (Sets the new Layout)
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LayoutManager(ByVal isMasterPage As Boolean, ByVal layoutLoc As BaseLayout.LayoutLocationType, ByVal deviceSize As Designer.Cdf.Constants.DeviceSizeEnum) As BaseLayout
        ' Later calls reuse the cached handler even if Type, layoutLoc or deviceSize have changed
        ' since. Only the three flags below are refreshed on each call.
        If _layoutMgr Is Nothing Then
            Select Case Me.Type
                Case LayoutType.BlankPanel : _layoutMgr = New BlankPanelLayout(Me, layoutLoc, deviceSize)
                Case LayoutType.PageButton : _layoutMgr = New PageButtonLayout(Me, layoutLoc, deviceSize)
                Case LayoutType.Panel : _layoutMgr = New PanelLayout(Me, layoutLoc, deviceSize)
                Case LayoutType.PanelButton : _layoutMgr = New PanelButtonLayout(Me, layoutLoc, deviceSize)
                Case LayoutType.PanelHeader : _layoutMgr = New PanelHeaderLayout(Me, layoutLoc, deviceSize)
                Case LayoutType.RecordGrid : _layoutMgr = New RecordGridLayout(Me, layoutLoc, deviceSize)
                Case LayoutType.RecordPanel : _layoutMgr = New RecordPanelLayout(Me, layoutLoc, deviceSize)
                Case LayoutType.RootLayout : _layoutMgr = New RootLayout(Me, layoutLoc, deviceSize)
                Case LayoutType.SearchAndFilter : _layoutMgr = New SearchAndFilterLayout(Me, layoutLoc, deviceSize)
                Case LayoutType.TableGridRegular : _layoutMgr = New TableGridRegularLayout(Me, layoutLoc, deviceSize)
                Case LayoutType.TableGridScrolling : _layoutMgr = New TableGridScrollingLayout(Me, layoutLoc, deviceSize)
                Case LayoutType.TableGridGallery : _layoutMgr = New TableGridGalleryRegularLayout(Me, layoutLoc, deviceSize)
                Case LayoutType.TableGridGalleryWithScrolling : _layoutMgr = New TableGridGalleryScrollingLayout(Me, layoutLoc, deviceSize)
                Case LayoutType.TablePanel : _layoutMgr = New TablePanelLayout(Me, layoutLoc, deviceSize)
                ' Any LayoutType value not listed above throws instead of falling back to a
                ' default handler.
                Case Else : Throw New Exception("Enum value is not recognized.")
            End Select
        End If
        ' These flags are reassigned on every call, so the last caller's location and master
        ' setting win for everyone holding this handler.
        _layoutMgr.IsMaster = isMasterPage
        ' WorkFlow locations are treated as being inside a record panel.
        _layoutMgr.IsInsideRecordPanel = layoutLoc = BaseLayout.LayoutLocationType.RecordPanel OrElse layoutLoc = BaseLayout.LayoutLocationType.WorkFlow
        _layoutMgr.IsInsideTablePanel = layoutLoc = BaseLayout.LayoutLocationType.TablePanel
        Return _layoutMgr
    End Function

    ''' <summary>
    ''' Returns a DataLayout object from the input string source.
    ''' </summary>
    ''' <param name="str"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetFromString(ByVal str As String) As DataLayout
        Dim tp As System.IO.TextReader
        Dim dl As DataLayout
        Dim xmlSer As System.Xml.Serialization.XmlSerializer

        xmlSer = New System.Xml.Serialization.XmlSerializer(GetType(DataLayout))
        tp = New System.IO.StringReader(str)
        dl = CType(xmlSer.Deserialize(tp), DataLayout)
        tp.Close()

        Return dl
    End Function

    ''' <summary>
    ''' Clone the current DataLayout object and return back the new copied object.
    ''' </summary>
    ''' <returns></returns>
    Public Function Clone() As DataLayout
        'Copied DataLayoutObject
        Dim copiedDataLayoutObject As DataLayout

        'Create a copy of the DataLayout object
        copiedDataLayoutObject = New DataLayout()

        ' The copy is independent of this layout, so editing the clone's rows does not affect the
        ' source.
        copiedDataLayoutObject.Row = RowControl.Clone(Me.Row)

        'Clones the attributes of the Datalayout objects table.
        copiedDataLayoutObject.TableAttributes = AttributeType.Clone(Me.TableAttributes)

        copiedDataLayoutObject.PanelControlName = PanelControlName

        copiedDataLayoutObject.Name = Name

        ' The clone always gets Prolog and Epilog, even when the source has Nothing. Such a clone
        ' serializes extra empty elements, so IsEquals against the source can be False. TempString
        ' is not copied.
        copiedDataLayoutObject.Prolog = New DataType()
        If Not Prolog Is Nothing Then
            copiedDataLayoutObject.Prolog.Value = Prolog.Value
        End If

        copiedDataLayoutObject.Epilog = New DataType()
        If Not Epilog Is Nothing Then
            copiedDataLayoutObject.Epilog.Value = Epilog.Value
        End If

        ' _layoutMgr is not copied, so the clone builds its own handler on first use.
        copiedDataLayoutObject.Type = Type

        Return copiedDataLayoutObject
    End Function
End Class

''' <summary>
''' A DataType contains the string value and evaluate string value.
''' </summary>
<Serializable(), _
    System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
    System.Diagnostics.DebuggerStepThroughAttribute(), _
    System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class DataType
    ''' <summary>
    ''' Both fields start at "" to match DefaultValue(""), so empty values are left out of the XML.
    ''' </summary>
    Private valueField As String = ""
    Private tempStringField As String = ""

    ''' <summary>
    ''' Gets or sets the string value of the DataObject.
    ''' </summary>
    ''' <value>A string value of the DataObject.</value>
    ''' <remarks></remarks>
    <DefaultValue("")> _
    Public Property Value() As String
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As String)
            Me.valueField = value
        End Set
    End Property

    <DefaultValue("")> _
    Public Property TempString() As String
        Get
            Return Me.tempStringField
        End Get
        Set(ByVal value As String)
            Me.tempStringField = value
        End Set
    End Property
End Class

''' <summary>
''' Contains the name and value pair meant for the column or for the table.
'''  (e.g. name = height, value = 100)
''' </summary>
''' <remarks></remarks>
<Serializable(), _
System.Diagnostics.DebuggerStepThroughAttribute(), _
System.ComponentModel.DesignerCategoryAttribute("code"), _
System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
Public Class AttributeType
    Private nameField As String = ""
    Private attributeValueField As String = ""

    ''' <summary>
    ''' Initializes a new instance of the AttributeType class.
    ''' </summary>
    ''' <remarks></remarks>
    Public Sub New()
        MyBase.New()
    End Sub

    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal value As String)
            Me.nameField = value
        End Set
    End Property

    Public Property AttributeValue() As String
        Get
            Return Me.attributeValueField
        End Get
        Set(ByVal value As String)
            Me.attributeValueField = value
        End Set
    End Property

    ''' <summary>
    ''' Initializes a new instance of the AttributeType class.
    ''' </summary>
    ''' <param name="name">The attribute name to set.</param>
    ''' <param name="value">The attribute value to set.</param>
    Public Sub New(ByVal name As String, ByVal value As String)
        Me.Name = name
        Me.AttributeValue = value
    End Sub

    ''' <summary>
    ''' Clones the input attributes and returns the new attribute types.
    ''' </summary>
    ''' <param name="attributes">The attribute to clone.</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function Clone(ByVal attributes() As AttributeType) As AttributeType()
        If attributes Is Nothing OrElse attributes.Length = 0 Then
            ' Always returns an array, never Nothing. Nothing and empty input both give an empty
            ' array, which serializes as an empty element rather than being omitted.
            Return CType((New System.Collections.ArrayList()).ToArray(GetType(AttributeType)), AttributeType())
        End If

        ' Clones the attribute(s)
        Dim attributesCopy() As AttributeType
        ReDim attributesCopy(attributes.Length - 1)

        For i As Integer = 0 To attributesCopy.Length - 1
            ' Each entry is a new object, so changing the copy leaves the source attributes
            ' unchanged. Entries of the input must not be Nothing.
            attributesCopy(i) = New AttributeType()
            attributesCopy(i).Name = attributes(i).Name
            attributesCopy(i).AttributeValue = attributes(i).AttributeValue
        Next

        Return attributesCopy
    End Function

    Public Shared Function GetFromString(ByVal str As String) As AttributeType
        Dim tp As System.IO.TextReader
        Dim dl As AttributeType
        Dim xmlSer As System.Xml.Serialization.XmlSerializer

        xmlSer = New System.Xml.Serialization.XmlSerializer(GetType(AttributeType))
        tp = New System.IO.StringReader(str)
        dl = CType(xmlSer.Deserialize(tp), AttributeType)
        tp.Close()

        Return dl
    End Function

    Public Function GetXMLstring() As String
        Dim xml As String
        Dim sw As System.IO.StringWriter
        Dim xmlSer As System.Xml.Serialization.XmlSerializer

        xmlSer = New System.Xml.Serialization.XmlSerializer(GetType(AttributeType))
        sw = New System.IO.StringWriter
        xmlSer.Serialize(sw, Me)
        xml = sw.ToString()
        sw.Close()

        Return xml
    End Function

    ''' <summary>
    ''' Adds the given attribute to the specified attributes, updating the old value if it exists
    ''' </summary>
    ''' <param name="attributes">attributes to process</param>
    ''' <param name="name">name of the attribute</param>
    ''' <param name="value">new value to add</param>
    ''' <returns>updated attributes</returns>
    Public Shared Function AddOrUpdateAttribute(ByRef attributes() As AttributeType, ByVal name As String, ByVal value As String) As AttributeType()
        Dim newAttribute As New AttributeType
        newAttribute.Name = name
        newAttribute.AttributeValue = value

        'if the attribute already exists just change the value
        If AttributeType.HasAttribute(attributes, name) Then
            ' Every entry with a matching name is updated in place, so the caller's existing
            ' objects change. The stored name is rewritten to the casing passed in. The same array
            ' is returned.
            For Each attribType As AttributeType In attributes
                'FWI-3735 : Make attribute name non case-sensitive
                If attribType.Name.ToLower() = name.ToLower() Then
                    attribType.Name = name
                    attribType.AttributeValue = value
                End If
            Next

            'return the attributes back
            Return attributes
        End If

        'adds the new attribute to the record control
        Dim attributesArray As New ArrayList
        If Not attributes Is Nothing Then attributesArray.AddRange(attributes)

        attributesArray.Add(newAttribute)
        ' Because attributes is ByRef, the caller's variable now refers to the new, longer array
        ' as well as receiving it as the return value.
        attributes = CType(attributesArray.ToArray(GetType(AttributeType)), AttributeType())

        'return the attributes back
        Return attributes
    End Function

    ''' <summary>
    ''' Removes the given attribute to the specified attributes
    ''' </summary>
    ''' <param name="attributes">attributes to process</param>
    ''' <param name="name">name of the attribute</param>
    ''' <returns>updated attributes</returns>
    Public Shared Function RemoveAttribute(ByRef attributes() As AttributeType, ByVal name As String) As AttributeType()

        ' Nothing in gives Nothing out. An empty array gives an empty array.
        If attributes Is Nothing Then Return Nothing

        Dim newAttributes As New ArrayList()
        For Each attribType As AttributeType In attributes
            'FWI-3735 : Make attribute name non case-sensitive
            If attribType.Name.ToLower() <> name.ToLower() Then
                ' Every case-insensitive match is dropped, not just the first.
                newAttributes.Add(attribType)
            End If
        Next
        attributes = CType(newAttributes.ToArray(GetType(AttributeType)), AttributeType())

        'return the attributes back
        Return attributes
    End Function

    ''' <summary>
    ''' Tells us if the passed attributes contain a given attribute
    ''' </summary>
    ''' <param name="attributes">attributes to process</param>
    ''' <param name="name">name of the attribute</param>
    ''' <returns>true if the attribute was found</returns>
    Public Shared Function HasAttribute(ByVal attributes() As AttributeType, ByVal name As String) As Boolean

        ' Matching here is case-insensitive, unlike ColumnControl.HasAttribute.
        If attributes Is Nothing Then Return False

        For Each attribType As AttributeType In attributes
            'FWI-3735 : Make attribute name non case-sensitive
            If attribType.Name.ToLower() = name.ToLower() Then
                Return True
            End If
        Next

        Return False
    End Function

    ''' <summary>
    ''' Gets the attribute value of a given attribute
    ''' </summary>
    ''' <param name="attributes">attributes to process</param>
    ''' <param name="name">name of the attribute</param>
    ''' <returns>value of the attribute</returns>
    Public Shared Function GetAttributeValue(ByVal attributes() As AttributeType, ByVal name As String) As String

        If attributes Is Nothing Then Return ""

        For Each attribType As AttributeType In attributes
            'FWI-3735 : Make attribute name non case-sensitive
            If attribType.Name.ToLower() = name.ToLower() Then
                ' Both a missing attribute and a Nothing value come back as "".
                If (attribType.AttributeValue Is Nothing) Then
                    Return ""
                Else
                    Return attribType.AttributeValue
                End If
            End If
        Next

        Return ""
    End Function

    ''' <summary>
    ''' Gets the attribute value of a given attribute
    ''' </summary>
    ''' <param name="attributes">resultset attributes to process</param>
    ''' <param name="name">name of the attribute</param>
    ''' <param name="defaultValue">name of the attribute</param>
    ''' <returns>value of the attribute</returns>
    Public Shared Function GetAttributeIntValue(ByVal attributes() As AttributeType, ByVal name As String, ByVal defaultValue As Integer) As Integer
        If attributes Is Nothing Then Return defaultValue

        For Each attribType As AttributeType In attributes
            ' Unlike HasAttribute and GetAttributeValue above, this match is case-sensitive. It
            ' stops at the first entry with the name.
            If attribType.Name = name Then
                Try
                    ' "0" is returned as 0 and is not replaced by the default. Convert.ToInt32
                    ' turns a Nothing string into 0.
                    Return Convert.ToInt32(attribType.AttributeValue)
                Catch ex As Exception
                    ' A value that is empty, non-numeric or too large for Int32 gives the default.
                    ' For example, "abc" with default 1 returns 1.
                    Return defaultValue
                End Try
            End If
        Next

        Return defaultValue
    End Function
End Class

'''	<summary>
'''	Contains the information for the column cell that displays the DesignerControl.
'''	</summary>
<Serializable(), _
System.Diagnostics.DebuggerStepThrough(), _
System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class ColumnControl

    Public Sub New()
        MyBase.New()
    End Sub
    ''' <summary>
    ''' Starting at "" matches DefaultValue(""), so an empty cell has no Value in the XML.
    ''' HasNoEmptyCell relies on Value being non-null.
    ''' </summary>
    Dim valueField As String = ""

    Private cellAttributesField() As AttributeType
    <System.ComponentModel.DefaultValueAttribute("")> _
    Public Property Value() As String
        Get
            Return Me.valueField
        End Get
        Set(ByVal value As String)
            Me.valueField = value
        End Set
    End Property

    <System.Xml.Serialization.XmlArrayItemAttribute("Attribute", IsNullable:=False)> _
    Public Property CellAttributes() As AttributeType()
        Get
            Return Me.cellAttributesField
        End Get
        Set(ByVal value() As AttributeType)
            Me.cellAttributesField = value
        End Set
    End Property

    ''' <summary>
    ''' Clone the current ColumnControl object and returns a copy of the object.
    ''' </summary>
    ''' <returns>A copied ColumnControl object</returns>
    ''' <remarks></remarks>
    Public Function Clone() As ColumnControl

        Dim copiedColumnControl As New ColumnControl()

        ' Attributes are copied as new objects. Tag is not copied, so a clone starts with no
        ' associated object.
        copiedColumnControl.CellAttributes = AttributeType.Clone(CellAttributes)
        copiedColumnControl.Value = Value

        Return copiedColumnControl

    End Function

    ''' <summary>
    '''This method clones all columnControl objects in a coll control array and returns
    '''an array of columnControls.
    ''' </summary>
    ''' <param name="colCtrl">Collection of columnControl objects </param>
    ''' <returns>An collection of columnControl objects </returns>
    Public Shared Function Clone(ByVal colCtrl() As ColumnControl) As ColumnControl()

        'If no column controls passed, nothing to copy so returning the empty ColumnControl array.
        If (colCtrl Is Nothing OrElse colCtrl.Length = 0) Then
            ' Always returns an array, never Nothing. Every element of a non-empty input must be
            ' non-null.
            Return CType((New System.Collections.ArrayList()).ToArray(GetType(ColumnControl)), ColumnControl())
        End If

        Dim returnArr(colCtrl.Length - 1) As ColumnControl

        For i As Integer = 0 To colCtrl.Length - 1

            If (colCtrl IsNot Nothing) Then
                returnArr(i) = colCtrl(i).Clone()
            End If
        Next

        Return returnArr

    End Function

    Public Shared Function GetFromString(ByVal str As String) As ColumnControl
        Dim tp As System.IO.TextReader
        Dim dl As ColumnControl
        Dim xmlSer As System.Xml.Serialization.XmlSerializer

        xmlSer = New System.Xml.Serialization.XmlSerializer(GetType(ColumnControl))
        tp = New System.IO.StringReader(str)
        dl = CType(xmlSer.Deserialize(tp), ColumnControl)
        tp.Close()

        Return dl
    End Function

    Public Function GetXMLstring() As String
        Dim xml As String
        Dim sw As System.IO.StringWriter
        Dim xmlSer As System.Xml.Serialization.XmlSerializer

        xmlSer = New System.Xml.Serialization.XmlSerializer(GetType(ColumnControl))
        sw = New System.IO.StringWriter
        xmlSer.Serialize(sw, Me)
        xml = sw.ToString()
        sw.Close()

        Return xml
    End Function

    Public Function ClonnedAttributes() As AttributeType()
        ' This returns a copy, so editing the result does not change this cell. If the cell has no
        ' attributes, the result is an empty array.
        Return Me.Clone().CellAttributes
    End Function

    Public Function HasAttribute(ByVal name As String) As Boolean

        If Me.CellAttributes Is Nothing Then Return False

        For Each attribType As AttributeType In Me.CellAttributes
            ' Matching is case-sensitive, unlike the shared AttributeType.HasAttribute.
            If attribType.Name = name Then
                Return True
            End If
        Next

        Return False
    End Function

    Public Function GetAttributeValue(ByVal attributeName As String) As String
        If Me.CellAttributes IsNot Nothing Then
            For Each attribType As AttributeType In Me.CellAttributes
                ' Case-sensitive match. The stored value is returned as is, so it can be Nothing.
                If attribType.Name = attributeName Then
                    Return attribType.AttributeValue
                End If
            Next
        End If
        Return ""
    End Function

    Public ReadOnly Property RowSpan() As Integer
        Get
            ' Defaults to 1 when the attribute is missing or not numeric. The name must be exactly
            ' "rowspan".
            Return AttributeType.GetAttributeIntValue(CellAttributes, "rowspan", 1)
        End Get
    End Property

    Public ReadOnly Property CellSpan() As Integer
        Get
            Return AttributeType.GetAttributeIntValue(CellAttributes, "colspan", 1)
        End Get
    End Property

    Public Sub AddAttribute(ByVal attributeName As String, ByVal attributeValue As String)
        'create a attributeType and sets its properties accordingly
        Dim newAttribute As New AttributeType()
        newAttribute.Name = attributeName
        newAttribute.AttributeValue = attributeValue

        'adds the new attribute to the Column control
        Dim attributes As New ArrayList
        If Not Me.CellAttributes Is Nothing Then attributes.AddRange(Me.CellAttributes)

        ' Appended without a duplicate check. Use AddOrUpdateAttribute to avoid a second entry
        ' with the same name.
        attributes.Add(newAttribute)
        Me.CellAttributes = CType(attributes.ToArray(GetType(AttributeType)), AttributeType())
    End Sub

    Public Sub RemoveAttributes(ByVal retainRowAndColSpan As Boolean)


        Dim attributes As New ArrayList
        ' CellAttributes must not be Nothing here, because iterating it would throw.
        For Each attribType As AttributeType In Me.CellAttributes
            'FWI-3735 : Make attribute name non case-sensitive
            If BaseClasses.Utils.StringUtils.InvariantEquals(attribType.Name, "rowspan", True) Then
                ' Only rowspan and colspan, matched case-insensitively, can survive. Every other
                ' attribute is always removed, and with False the result is an empty array.
                If retainRowAndColSpan Then attributes.Add(attribType)
            ElseIf BaseClasses.Utils.StringUtils.InvariantEquals(attribType.Name, "colspan", True) Then
                If retainRowAndColSpan Then attributes.Add(attribType)
            End If

        Next attribType

        Me.CellAttributes = CType(attributes.ToArray(GetType(AttributeType)), AttributeType())
    End Sub

    Public Sub RemoveAttribute(ByVal name As String)

        If Me.CellAttributes Is Nothing Then Return

        Dim attributes As New ArrayList
        For Each attribType As AttributeType In Me.CellAttributes
            'FWI-3735 : Make attribute name non case-sensitive
            If BaseClasses.Utils.StringUtils.InvariantEquals(attribType.Name, name, True) Then
            Else
                ' Every case-insensitive match is dropped. If nothing matches, the array is still
                ' replaced by a new array with the same entries.
                attributes.Add(attribType)
            End If
        Next
        Me.CellAttributes = CType(attributes.ToArray(GetType(AttributeType)), AttributeType())
    End Sub


    ''' <summary>
    ''' This method updates the value for the attribute
    ''' </summary>
    ''' <param name="attributeName">the attribute name</param>
    ''' <param name="attributeValue">new value for the attribute</param>
    ''' <remarks></remarks>
    Public Sub UpdateAttribute(ByVal attributeName As String, ByVal attributeValue As String)
        If Me.CellAttributes IsNot Nothing Then
            If Me.CellAttributes.Length <= 0 Then Exit Sub
            For Each attrib As AttributeType In Me.CellAttributes
                ' This is a case-sensitive exact match that updates every matching entry. If no
                ' entry matches, nothing is added.
                If attrib.Name.Equals(attributeName) Then
                    attrib.AttributeValue = attributeValue
                End If
            Next
        End If
    End Sub

    Public Sub AddOrUpdateAttribute(ByVal attributeName As String, ByVal attributeValue As String)
        ' Because HasAttribute is case-sensitive, an existing "ColSpan" plus a call with "colspan"
        ' adds a second entry instead of updating the first.
        If HasAttribute(attributeName) Then
            UpdateAttribute(attributeName, attributeValue)
        Else
            AddAttribute(attributeName, attributeValue)
        End If
    End Sub

    ''' <summary>
    ''' Holds any associated object for the cell. Clone does not copy it.
    ''' </summary>
    Private _tag As Object
    ''' <summary>
    ''' Sets a reference data for the object.
    ''' </summary>
    ''' <value>An object to associate with the dataObject.</value>
    ''' <returns>The current associated object or Nothing.</returns>
    ''' <remarks>If Nothing is set the current association is destroyed.</remarks>
    Public Property Tag() As Object
        Get
            Return _tag
        End Get
        Set(ByVal value As Object)
            _tag = value
        End Set
    End Property

End Class
