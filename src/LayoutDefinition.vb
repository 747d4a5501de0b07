' Holds a panel's DataLayout sections as one array that XmlSerializer reads and writes, plus
' shared string constants naming designer tab pages and object kinds. The lookups scan the Layout
' array in order and return the first match or Nothing, while RemoveLayoutByType replaces the
' whole array. GetXMLstring and SaveToXML write the instance, GetFromXML and GetLayoutFromString
' read it back, and Clone chains a write into a read. Errors while reading a file reach the
' caller, but errors while parsing a string return Nothing.
Option Strict On
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization
Imports Microsoft.VisualBasic

   ''' <summary>
   ''' The layoutDefinition inside each Panel object
   ''' </summary>
<Serializable(), System.Diagnostics.DebuggerStepThroughAttribute(), System.ComponentModel.DesignerCategoryAttribute("code"), System.Xml.Serialization.XmlRootAttribute([Namespace]:="", IsNullable:=True), System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42")> _
   Public Class LayoutDefinition
	''' <summary>
	''' Backing array for Layout; it stays Nothing until it is set or deserialized, which is why
	''' every lookup below checks for Nothing before looping.
	''' </summary>
	Private layoutField() As DataLayout


       ''' <summary>
       ''' The doubled ampersand makes a WinForms control show one literal "&amp;" rather than a
       ''' mnemonic underline; these captions match the text BaseLayout.TabsList adds, so string
       ''' comparisons against that list line up.
       ''' </summary>
       Public Const FieldTabPage As String = "Fields, Labels, Sums && Counts"
       Public Const ReportFormTabPage As String = "Reports && Forms"
       Public Const OtherTabPage As String = "ASPX && Other Controls"
       Public Const NoObjectTabPage As String = "NoObject"
       Public Const RecordPanel As String = "Record"
       Public Const TablePanel As String = "Table"

       ''' <summary>
       ''' FiltersTabPage and GoogleMapTabPage equal the defaults of BaseLayout's overridable
       ''' properties, and ButtonsTabPage and PageButtonsTabPage are the two values
       ''' BaseLayout.ButtonsTabPage picks between by location.
       ''' </summary>
       Public Const FiltersTabPage As String = "Filters"
       Public Const FilterButtonsTabPage As String = "FilterButtons"
       Public Const ButtonsTabPage As String = "Buttons"
       Public Const FieldFiltersTabPage As String = "FieldFilters"
       Public Const AboveColumnFilterTabPage As String = "AboveColumnFilters"
       Public Const SearchFiltersTabPage As String = "SearchFilters"

       Public Const TotalsObject As String = "Totals"
       Public Const ThirdPartyObject As String = "ThirdParty"
       Public Const HeaderFooterMenuPage As String = "Header, Footer && Menu"
       Public Const MenuTabPage As String = "Menu"
       Public Const RowButtonsTabPage As String = "RowButtons"
       Public Const PageButtonsTabPage As String = "PageButtons"
       Public Const GoogleMapTabPage As String = "GoogleMap"
       Public Const ChartsTabPage As String = "Charts"

       Public Const HeaderOject As String = "Header"
       Public Const FooterOject As String = "Footer"
       Public Const MenuOject As String = "Menu"
       Public Const FieldValueObject As String = "FieldValue"
       Public Const FieldLabelObject As String = "FieldLabel"
       Public Const ASPXObject As String = "ASPX"
       Public Const GENObject As String = "GEN"
       Public Const SumsAndCountsObject As String = "Reporting"
       Public Const PanelObject As String = "Panel"
       Public Const CustomGENObject As String = "CustomGEN"

       ''' <summary>
       ''' XmlSerializer needs this parameterless constructor to create the instance while reading.
       ''' </summary>
       Public Sub New()

       End Sub
       ''' <summary>
       ''' XmlElement on an array property writes each DataLayout as its own repeated &lt;Layout&gt;
       ''' element directly under the root, with no wrapping array element.
       ''' </summary>
       <System.Xml.Serialization.XmlElementAttribute("Layout")> _
       Public Property Layout() As DataLayout()
           Get
               Return Me.layoutField
           End Get
           Set(ByVal value As DataLayout())
               Me.layoutField = value
           End Set
       End Property

	Private tempStringField As String = ""

	''' <summary>
	''' DefaultValue lets XmlSerializer skip writing this element while the value equals the
	''' default.
	''' </summary>
	<DefaultValueAttribute("")> _
	Public Property TempString() As String
		Get
			Return Me.tempStringField
		End Get
		Set
			Me.tempStringField = value
		End Set
       End Property

       ''' <summary>
       ''' Serializes the whole instance, Layout and TempString included, into an in-memory string;
       ''' Clone feeds this text back through GetLayoutFromString.
       ''' </summary>
       Public Function GetXMLstring() As String
           Dim theSerializer As New XmlSerializer(GetType(LayoutDefinition))
           Dim theTextWriter As New StringWriter()

           'Serialize this instance into xml.
           theSerializer.Serialize(theTextWriter, Me)
           Dim theXml As String = theTextWriter.ToString
           theTextWriter.Close()
           Return theXml
       End Function

       ''' <summary>
       ''' Deep copy by serializing to XML and parsing it back. Only members that XmlSerializer
       ''' writes are copied. If the text cannot be parsed, the result is Nothing.
       ''' </summary>
       Public Function Clone() As LayoutDefinition
           Return GetLayoutFromString(GetXMLstring)
       End Function

       ''' <summary>
       ''' Compares each section's Name with the enum member's text, so a section matches only if
       ''' its Name spells that member exactly; the first match wins and any exception becomes
       ''' Nothing.
       ''' </summary>
       Public Function GetLayoutSection(ByVal sectionName As SectionNameType) As DataLayout
           Dim curLayout As DataLayout
           Try
               If sectionName.ToString() Is Nothing OrElse sectionName.ToString.Trim() = "" Then
                   Return Nothing
               End If
               If Not (Layout Is Nothing) Then
                   For Each curLayout In Layout
                       If curLayout.Name = sectionName.ToString() Then
                           Return curLayout
                       End If
                   Next
               End If
           Catch ex As Exception
               Return Nothing
           End Try
           Return Nothing  ' not found
       End Function

       ''' <summary>
       ''' Sums the colspan of each cell in the first row of the first layout named layoutName that
       ''' has rows, passing 1 as the default for each cell; for example, cells with colspan 2, none
       ''' and 1 give 2 + 1 + 1 = 4. A matching layout with no rows is passed over and the search
       ''' continues; no match gives 0.
       ''' </summary>
       Public Function GetColumnSpanCount(ByVal layoutName As String) As Integer
           Dim colCount As Integer = 0
           If Layout Is Nothing Then Return colCount
           For Each curLayout As DataLayout In Layout
               If curLayout.Name = layoutName Then  'found the Header Section
                   Dim rc As RowControl() = curLayout.Row()
                   If rc IsNot Nothing AndAlso rc.Length > 0 Then    ' has a row
                       ' A first row whose Cell array is Nothing counts as zero columns, so the
                       ' loop is skipped and 0 is returned for that layout.
                       Dim numCols As Integer = If(rc(0).Cell Is Nothing, 0, rc(0).Cell.Length)
                       For ctr As Integer = 0 To numCols - 1
                           colCount += AttributeType.GetAttributeIntValue(rc(0).Cell(ctr).CellAttributes, "colspan", 1)

                       Next
                       Return colCount
                   End If
               End If
           Next
           Return colCount
       End Function

       ''' <summary>
       ''' Flattens every cell of every row of every layout into one list, in layout order and then
       ''' row order; rows or layouts whose arrays are Nothing add nothing.
       ''' </summary>
       Public Function GetAllCell() As ArrayList
           Dim theArray As New ArrayList
           If (Layout IsNot Nothing) Then
               For Each curLayout As DataLayout In Layout
                   Dim rows As RowControl() = curLayout.Row()
                   If (rows IsNot Nothing) Then
                       For Each rc As RowControl In rows
                           Dim colControls As ColumnControl() = rc.Cell
                           If (colControls IsNot Nothing) Then
                               theArray.AddRange(colControls)
                           End If
                       Next
                   End If
               Next
           End If
           Return theArray
       End Function

       ''' <summary>
       ''' Returns the first layout of the given type, or Nothing when Layout is unset or no entry
       ''' matches.
       ''' </summary>
       Public Function GetLayoutByType(ByVal layoutType As LayoutType) As DataLayout
           Dim curLayout As DataLayout = Nothing
           If (Layout IsNot Nothing) Then
               For Each theLayout As DataLayout In Layout
                   If (theLayout.Type = layoutType) Then
                       curLayout = theLayout
                       Exit For
                   End If
               Next
           End If
           Return curLayout
       End Function

       ''' <summary>
       ''' Rebuilds the array, keeping the other layouts in their original order; afterwards Layout
       ''' is an empty array rather than Nothing, even if it started unset.
       ''' </summary>
       Public Sub RemoveLayoutByType(ByVal layoutType As LayoutType)
           Dim layoutList As ArrayList = New ArrayList
           If (Layout IsNot Nothing) Then
               For Each curLayout As DataLayout In Layout
                   If (curLayout.Type <> layoutType) Then
                       layoutList.Add(curLayout)
                   End If
               Next
           End If
           Layout = DirectCast(layoutList.ToArray(GetType(DataLayout)), DataLayout())
       End Sub

       Public Shared Function GetFromXML(ByVal path As String) As LayoutDefinition
           ' Serialize: Convert an object into its XML equivalent.
           ' Deserialize: Recreate the object from the XML. 

           ' Construct an instance of the XmlSerializer with the type
           ' of object that is being serialized.
           Dim mySerializer As New XmlSerializer(GetType(LayoutDefinition))

           ' To read the file, create a StreamReader.
           Dim myFileStream As New StreamReader(path)

           ' Call the Deserialize method and cast to the object type.
           Dim theLayout As LayoutDefinition
           ' Finally closes the reader even when Deserialize throws; unlike GetLayoutFromString, a
           ' missing file or bad XML here reaches the caller as an exception.
           Try
               theLayout = DirectCast(mySerializer.Deserialize(myFileStream), LayoutDefinition)
           Finally
               myFileStream.Close()
           End Try
           Return theLayout
       End Function

       ''' <summary>
       ''' Writes myLayout to path, creating or overwriting the file; the result is True once
       ''' written, and failures surface as exceptions rather than False.
       ''' </summary>
       Public Shared Function SaveToXML(ByVal path As String, ByVal myLayout As LayoutDefinition) As Boolean
           ' Serialize: Convert an object into its XML equivalent.
           ' Deserialize: Recreate the object from the XML. 

           ' Construct an instance of the XmlSerializer with the type
           ' of object that is being serialized.
           Dim mySerializer As New XmlSerializer(GetType(LayoutDefinition))

           ' To write the file, create a StreamWriter.
           Dim myFileStream As New StreamWriter(path)

           ' Call the Serialize method to write the object.
           mySerializer.Serialize(myFileStream, myLayout)
           myFileStream.Close()
           Return True
       End Function

       Public Shared Function GetLayoutFromString(ByVal layoutDef As String) As LayoutDefinition
           Try
               Dim stringReader As New StringReader(layoutDef)
               Dim xmlReader As New XmlTextReader(stringReader)
               ' With no resolver set, the reader does not fetch external resources that the text
               ' refers to.
               xmlReader.XmlResolver = Nothing

               Dim mySerializer As New XmlSerializer(GetType(LayoutDefinition))
               Dim theLayout As LayoutDefinition
               theLayout = DirectCast(mySerializer.Deserialize(xmlReader), LayoutDefinition)
               Return theLayout
           Catch ex As Exception
               Return Nothing
           End Try
       End Function

       ''' <summary>
       ''' Gets the DataLayout by PanelControlName and LayoutType.
       ''' Sometimes the datalayout name is changed by user. So use PanelControlName instead.
       ''' Prerequisites: PanelControlName must be unique. Otherwise wrong results will be returned.
       ''' </summary>
       ''' <returns></returns>
       ''' <remarks></remarks>
       Public Function GetDataLayout(ByVal panelCtrlName As String, ByVal type As LayoutType) As DataLayout
           If Layout Is Nothing Then
               Return Nothing
           End If
           ' Both PanelControlName and Type must match; the first such layout is returned, or
           ' Nothing when there is none.
           For Each curLayout As DataLayout In Layout
               If curLayout.PanelControlName = panelCtrlName AndAlso curLayout.Type = type Then
                   Return curLayout
               End If
           Next
           Return Nothing
       End Function
       '---------------------------------------------------------------------
       ' The following are global functions that provide short-cuts for the commonly used programmatic functions
       '---------------------------------------------------------------------

       Public Shared Function CreateCell(ByVal CellValue As String) As ColumnControl
           ' Builds a ColumnControl with only Value set and every other member left at its
           ' default.
           Dim cc As New ColumnControl()
           cc.Value = CellValue
           Return cc
       End Function

   End Class
