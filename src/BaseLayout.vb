Imports System.ComponentModel

Imports GalvaVik.Designer.Cdf.Constants


''' <summary>
''' Base for all panel layouts. Each subclass supplies its own prototype through GetPrototype.
''' The instance keeps the stored layout, where the panel sits and the device size it targets.
''' </summary>
Public MustInherit Class BaseLayout

#Region "LayoutLocationType enum"
    Public Enum LayoutLocationType
        PageLevel        '  Directly under the page, not inside the record or table panel
        TablePanel       '  Inside a table panel
        RecordPanel      '  Inside a record panel
        WorkFlow         ' Work flow panel

    End Enum
#End Region

    private _dataLayout As DataLayout
''' <summary>
''' This must be set for a blank panel, because TabsList reads its tabs through the parent's
''' layout manager.
''' </summary>
Private _parentDataLayout As DataLayout      ' Need this to implement InheritFromParent
    Private _defaultRowAttributes As New Hashtable ' Stores the row's attributes names and default values
    Private _defaultCellAttributes As New Hashtable ' Stores the cell's attributes names and default values

    Private _isMaster As Boolean = False
    Private _IsInsideRecordPanel As Boolean = False
    Private _IsInsideTablePanel As Boolean = False
    private _layoutLocType As LayoutLocationType
    protected _deviceSize as DeviceSizeEnum = DeviceSizeEnum.StandardDesktop
    
    ''' <summary>
    ''' changed this to public so we can temporarily set the _tabsList to null
    ''' so that when we save the prototype to record panels, we need cater for Buttons tab
    ''' </summary>
    ''' <remarks></remarks>
    Public _tabsList As ArrayList = Nothing

    ''' <summary>
    ''' returns prototype layout of the implemented class.
    ''' </summary>
    Public MustOverride Function GetPrototype() As DataLayout

    ''' <summary>
    ''' Get the data layout. (eg.the one saved in xml)
    ''' </summary>
    Public ReadOnly Property DataLayout() As DataLayout
        Get
            Return _dataLayout
        End Get
    End Property

    ''' <summary>
''' Gets or sets the parent data layout
''' </summary>
''' <remarks></remarks>
Public Property ParentDataLayout() As DataLayout
Get
Return _parentDataLayout
End Get
Set(ByVal value As DataLayout)
_parentDataLayout = value
End Set
    End Property

    ''' <summary>
    ''' The base class reports a single Others section. Layouts with header, repeater or totals
    ''' rows override this.
    ''' </summary>
    Public Overridable ReadOnly Property RowSections() As RowSectionType()
        Get
            Dim type(0) As RowSectionType
            type(0) = RowSectionType.Others
            Return type
        End Get
    End Property

    Public Property IsMaster() As Boolean
        Get
            Return _isMaster
        End Get
        Set(ByVal Value As Boolean)
            _isMaster = Value
        End Set
    End Property
    ''' <summary>
    ''' If this is a mobile layout.
    ''' </summary>
    Public ReadOnly Property IsMobile() As Boolean
        Get
            ' Only StandardMobile counts here, so a tablet layout is not treated as mobile.
            Return (_deviceSize = DeviceSizeEnum.StandardMobile)
        End Get
    End Property

    ''' <summary>
    ''' Is the layout inside RecordPanel?
    ''' </summary>
    Public Property IsInsideRecordPanel() As Boolean
        Get
            Return _IsInsideRecordPanel
        End Get
        Set(ByVal Value As Boolean)
            _IsInsideRecordPanel = Value
        End Set
    End Property
    ''' <summary>
    ''' Is the layout inside TablePanel?
    ''' </summary>
    Public Property IsInsideTablePanel() As Boolean
        Get
            Return _IsInsideTablePanel
        End Get
        Set(ByVal Value As Boolean)
            _IsInsideTablePanel = Value
        End Set
    End Property

    ''' <summary>
    ''' IsMaster and the two IsInside flags are not set here and stay False until assigned.
    ''' </summary>
    Public Sub New(ByVal dataLayout As DataLayout, ByVal layoutLocType As LayoutLocationType, ByVal deviceSize As DeviceSizeEnum)
        _dataLayout = dataLayout
        _layoutLocType = layoutLocType
        _deviceSize = deviceSize
    End Sub
    ''' <summary>
    ''' Returns the array of attribute types that exist in row.
    ''' </summary>
    Public Overridable Function GetRowAttribute(ByVal rowType As RowSectionType) As AttributeType()
        ' This returns an empty array, never Nothing, so callers can loop over it without a
        ' check.
        Dim attributes As New ArrayList
        Return DirectCast(attributes.ToArray(GetType(AttributeType)), AttributeType())
    End Function

    ''' <summary>
    ''' Returns the array of attribute types that exist in cell
    ''' </summary>
    Public Overridable Function GetCellAttribute(ByVal colIndex As Integer, ByVal rowType As RowSectionType) As AttributeType()
        ' Same as GetRowAttribute: an empty array unless a subclass overrides it.
        Dim attributes As New ArrayList
        Return DirectCast(attributes.ToArray(GetType(AttributeType)), AttributeType())
    End Function

    Public ReadOnly Property TabsList() As ArrayList
        Get
            ' A blank panel has no tab list of its own. It uses the parent's list, so
            ' ParentDataLayout must not be Nothing here.
            If (Me.DataLayout.Type() = LayoutType.BlankPanel) Then   ' For a blank panel, get the tabsList from the layout manager of the parent
                Return ParentDataLayout.LayoutManager(_isMaster, _layoutLocType, _deviceSize).TabsList
            End If
            ' The list is built once and cached in _tabsList. Setting _tabsList to Nothing
            ' makes the next read rebuild it, which picks up the current overridable tab
            ' names.
            If (_tabsList Is Nothing) Then
                Dim tabs As New ArrayList
                ' These literals must stay equal to the tab constants in LayoutDefinition,
                ' such as HeaderFooterMenuPage and FieldTabPage, or lookups by those constants
                ' will not match.
                tabs.Add("Header, Footer && Menu")
                tabs.Add("Reports && Forms") 'add report & forms tab
                tabs.Add("Charts") 'add charts tab
                tabs.Add("Fields, Labels, Sums && Counts")  'labels may also be sums/counts
                tabs.Add(GoogleMapTabPage)  'google map
                tabs.Add(FiltersTabPage)  'filters
                tabs.Add(ButtonsTabPage)
                tabs.Add("ASPX && Other Controls")
                _tabsList = tabs
            End If
            Return _tabsList
        End Get
    End Property

    Protected Overridable ReadOnly Property GoogleMapTabPage() As String
        Get
            Return "GoogleMap"
        End Get
    End Property

    Protected Overridable ReadOnly Property ButtonsTabPage() As String
        Get
            ' Page-level and record panels both get PageButtons. Table panels and work flow
            ' panels get the row-level Buttons tab.
            If (_layoutLocType = LayoutLocationType.PageLevel) Then
                Return "PageButtons"
            ElseIf (_layoutLocType = LayoutLocationType.RecordPanel) Then
                Return "PageButtons"
            Else   ' table panel or work flow
                Return "Buttons"
            End If
        End Get
    End Property

    Protected Overridable ReadOnly Property FiltersTabPage() As String
        Get
            Return "Filters"
        End Get
    End Property

    ''' <summary>
    ''' Returns the heading text shown for a row section.
    ''' </summary>
    Public Function GetSectionHeaderText(ByVal rowType As RowSectionType, ByVal layout As DataLayout) As String
        Select Case rowType
            Case RowSectionType.Header
                Return "Column Headings"
            Case RowSectionType.Repeater
                ' Both gallery grid types lay records out across, so their repeater is headed
                ' as columns. Any other layout type gets "Table Rows".
                If (layout.Type = LayoutType.TableGridGallery OrElse layout.Type = LayoutType.TableGridGalleryWithScrolling) Then
                    Return "Table Columns"
                Else
                    Return "Table Rows"
                End If
            Case RowSectionType.Totals
                Return "Footings"
            ' Sections without a heading return an empty string rather than Nothing.
            Case Else
                Return ""
        End Select
    End Function

    ' Default Column Index is 0 for most layouts. For scrollable table, it's lowest spot col index
    Public Overridable Function GetDefaultSelectedColumnIndex() As Integer
        Return 0
    End Function

End Class
