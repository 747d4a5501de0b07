''' <summary>
''' Builds the cells, rows and layouts that the tests work on, as the designer does.
''' </summary>
Module Build

    ''' <summary>
    ''' A cell with its value and attribute name/value pairs.
    ''' </summary>
    Function Cell(ByVal value As String, ByVal ParamArray attrs() As String) As ColumnControl
        Dim c As ColumnControl = LayoutDefinition.CreateCell(value)
        For i As Integer = 0 To attrs.Length - 1 Step 2
            c.AddAttribute(attrs(i), attrs(i + 1))
        Next
        Return c
    End Function

    Function Row(ByVal type As RowSectionType, ByVal ParamArray cells() As ColumnControl) As RowControl
        Dim r As New RowControl
        r.Type = type
        r.Cell = cells
        Return r
    End Function

    Function Layout(ByVal name As String, ByVal type As LayoutType, ByVal ParamArray rows() As RowControl) As DataLayout
        Dim dl As New DataLayout(name, type)
        dl.Row = rows
        Return dl
    End Function

    ''' <summary>
    ''' The handler of a new layout of this type, as the designer asks for it.
    ''' </summary>
    Function Handler(ByVal type As LayoutType, _
            Optional ByVal deviceSize As DeviceSizeEnum = DeviceSizeEnum.StandardDesktop, _
            Optional ByVal loc As LayoutLocationType = LayoutLocationType.PageLevel) As BaseLayout
        Return New DataLayout("x", type).LayoutManager(False, loc, deviceSize)
    End Function

    ''' <summary>
    ''' Attributes as "name=value" text, in order, for short comparisons.
    ''' </summary>
    Function Text(ByVal attrs() As AttributeType) As String
        Return String.Join(";", attrs.Select(Function(a) a.Name & "=" & a.AttributeValue))
    End Function

End Module
