' Holds one row of an XML layout: its cells, its row-level name/value attributes, a section type
' and a name, each mapped to XML by the serialization attributes on its property. Copies go
' through the instance Clone, which both the shared array Clone and ClonnedAttributes call. Text
' conversion goes through GetFromString and GetXMLstring. AddAttribute and RemoveCell build a new
' array and assign it back rather than editing the old one in place.
Imports System.ComponentModel
Imports System.Xml.Serialization

''' <remarks/>
<System.CodeDom.Compiler.GeneratedCodeAttribute("xsd", "2.0.50727.42"), _
  System.SerializableAttribute(), _
 System.Diagnostics.DebuggerStepThroughAttribute(), _
 System.ComponentModel.DesignerCategoryAttribute("code")> _
Public Class RowControl

    ''' <summary>
    ''' XmlElementAttribute on Cell writes each item as a Cell element directly under the row, with
    ''' no wrapper element.
    ''' </summary>
    Private cellField() As ColumnControl

    Private rowAttributesField() As AttributeType
    ''' <summary>
    ''' Matches the DefaultValueAttribute on Type, so XmlSerializer leaves Others out of the XML and
    ''' a row read without the attribute stays Others.
    ''' </summary>
    Private typeField As RowSectionType = RowSectionType.Others

    Private nameField As String = ""

    '''<remarks/>
    <System.Xml.Serialization.XmlElementAttribute("Cell")> _
    Public Property Cell() As ColumnControl()
        Get
            Return Me.cellField
        End Get
        Set(ByVal Value As ColumnControl())
            Me.cellField = Value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlArrayItemAttribute("Attribute", IsNullable:=False)> _
    Public Property RowAttributes() As AttributeType()
        Get
            Return Me.rowAttributesField
        End Get
        Set(ByVal Value As AttributeType())
            Me.rowAttributesField = Value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute(), _
    DefaultValueAttribute(RowSectionType.Others)> _
    Public Property Type() As RowSectionType
        Get
            Return Me.typeField
        End Get
        Set(ByVal Value As RowSectionType)
            Me.typeField = Value
        End Set
    End Property

    '''<remarks/>
    <System.Xml.Serialization.XmlAttributeAttribute(), _
        DefaultValueAttribute("")> _
    Public Property Name() As String
        Get
            Return Me.nameField
        End Get
        Set(ByVal Value As String)
            Me.nameField = Value
        End Set
    End Property

    ''' <summary>
    ''' create an identical clone of this object
    ''' </summary>
    Public Function Clone() As RowControl
        Dim newRowCtrl As New RowControl
        ' The two arrays go through the element types' shared Clone helpers, while the enum and
        ' the string are assigned directly.
        newRowCtrl.RowAttributes = AttributeType.Clone(Me.RowAttributes)
        newRowCtrl.Cell = ColumnControl.Clone(Me.Cell)
        newRowCtrl.Type = Me.Type
        newRowCtrl.Name = Me.Name

        Return newRowCtrl
    End Function

    Public Shared Function Clone(rowCtrl() As RowControl) As RowControl()
        ' Null and empty input both return a zero-length RowControl array, never Nothing.
        If rowCtrl Is Nothing OrElse rowCtrl.Length= 0 Then
            Return New ArrayList().ToArray(GetType(RowControl))
        End If

        Dim newRowCtrl(rowCtrl.Length -1) As RowControl

        Dim i As Integer
        For i = 0 To rowCtrl.Length -1
           ' Null slots stay Nothing so indexes line up; e.g. {r0, Nothing, r2} gives {copy of r0,
           ' Nothing, copy of r2}.
           If rowCtrl(i) IsNot Nothing Then newRowCtrl(i) = rowCtrl(i).Clone
        Next i

        Return newRowCtrl
    End Function

    ''' <summary>
    ''' Create an instance from a xml string.
    ''' </summary>
    Shared Function GetFromString(ByVal str As String) As RowControl
        Dim serializer As System.Xml.Serialization.XmlSerializer
        serializer = New System.Xml.Serialization.XmlSerializer(GetType(RowControl))
        Dim reader As System.IO.StringReader = New System.IO.StringReader(str)
        ' Deserialize returns Object, which is converted implicitly to RowControl; text whose root
        ' element is not RowControl makes XmlSerializer throw.
        GetFromString = serializer.Deserialize(reader)
        reader.Close()
    End Function

    ''' <summary>
    ''' Create an xml string.
    ''' </summary>
    Shadows Function GetXMLstring() As String
        Dim serializer As System.Xml.Serialization.XmlSerializer
        serializer = New System.Xml.Serialization.XmlSerializer(GetType(RowControl))
        Dim writer As System.IO.StringWriter = New System.IO.StringWriter
        serializer.Serialize(writer, Me)
        GetXMLstring = writer.ToString
        writer.Close()
    End Function

    ''' <summary>
    ''' Get all the attributes
    ''' </summary>
    Function ClonnedAttributes() As AttributeType()
        ' Clones the whole row, cells included, only to return that clone's attribute array.
        Return Me.Clone.RowAttributes
    End Function

    ''' <summary>
    ''' true if the attribute exists and defined in current cell
    ''' </summary>
    ''' <param name="name">name of attribute to be searched</param>
    Function HasAttribute(ByVal name As String) As Boolean
        If Not Me.RowAttributes Is Nothing Then
            For Each attr As AttributeType In Me.RowAttributes
                ' Returns on the first Name match; when RowAttributes is Nothing the loop is
                ' skipped and the result is False.
                If attr.Name = name Then
                    Return True
                End If
            Next
        End If

        Return False
    End Function

    ''' <summary>
    ''' Add a new attribute into the cell.
    ''' </summary>
    ''' <param name="attributeName">name of the new attribute.</param>
    ''' <param name="attributeValue">value of the new attribute.</param>
    Sub AddAttribute(ByVal attributeName As String, ByVal attributeValue As String)
        Dim attr As AttributeType
        attr = New AttributeType
        attr.Name = attributeName
        attr.AttributeValue = attributeValue

        Dim list As ArrayList
        list = New ArrayList
        ' Existing order is kept and the new attribute goes last. No name check is made, so a name
        ' that is already present ends up listed twice.
        If Me.RowAttributes IsNot Nothing Then list.AddRange(Me.RowAttributes)
        list.Add(attr)

        Me.RowAttributes = list.ToArray(GetType(AttributeType))
    End Sub

    ''' <summary>
    ''' Remove a column from the row
    ''' </summary>
    ''' <param name="column"></param>
    Sub RemoveCell(column As ColumnControl)
        Dim newCellList As New List(Of ColumnControl)
        Dim curCol As ColumnControl

        For Each curCol In Cell
            ' Compares by reference: every entry that is this exact instance is dropped, while a
            ' different cell with equal content stays.
            If curCol IsNot column Then
                newCellList.Add(curCol)
            End If
        Next

        Cell = newCellList.ToArray()
    End Sub
End Class
