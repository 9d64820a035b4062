' Stand-in for Telerik's RadGrid: raises NeedDataSource, then renders a table with a header row of
' the columns' HeaderText and a row per data row, each cell made from the column's ItemTemplate.
' Paging, sorting, filtering and client settings are taken from the markup but have no behaviour.
Namespace Telerik.Web.UI

    <ParseChildren(True), PersistChildren(False)>
    Public Class RadGrid
        Inherits WebControl

        Public Event NeedDataSource(sender As Object, e As GridNeedDataSourceEventArgs)

        Public Property DataSource As Object

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public Property MasterTableView As New GridTableView
        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public Property PagerStyle As New GridSettings
        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public Property GroupingSettings As New GridSettings
        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public Property ClientSettings As New GridSettings
        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public Property FilterMenu As New GridSettings

        Public Sub New()
            MyBase.New(HtmlTextWriterTag.Div)
        End Sub

        Protected Overrides Sub OnPreRender(e As EventArgs)
            MyBase.OnPreRender(e)
            ' Here NeedDataSource is raised on every request, with no rebind reason in its
            ' arguments; Telerik's RadGrid raises it only when it needs data and passes a
            ' RebindReason.
            RaiseEvent NeedDataSource(Me, New GridNeedDataSourceEventArgs)

            Dim table As New Table With {.EnableViewState = False, .Width = Unit.Percentage(100)}
            Dim header As New TableHeaderRow
            For Each column As GridTemplateColumn In MasterTableView.Columns
                Dim cell As New TableHeaderCell With {.Text = HttpUtility.HtmlEncode(column.HeaderText)}
                cell.ApplyStyle(column.HeaderStyle)
                header.Cells.Add(cell)
            Next
            table.Rows.Add(header)
            Controls.Clear()
            Controls.Add(table)

            Dim rows As IEnumerable = If(TypeOf DataSource Is IListSource, CType(DataSource, IListSource).GetList(), CType(DataSource, IEnumerable))
            If rows Is Nothing Then Return
            Dim index As Integer = 0
            For Each dataItem As Object In rows
                Dim row As New TableRow
                table.Rows.Add(row)
                For Each column As GridTemplateColumn In MasterTableView.Columns
                    ' Each cell is its own GridDataItem here, whereas in Telerik's RadGrid a
                    ' GridDataItem is the whole data row.
                    Dim cell As New GridDataItem(dataItem, index)
                    cell.ApplyStyle(column.ItemStyle)
                    If column.ItemTemplate IsNot Nothing Then column.ItemTemplate.InstantiateIn(cell)
                    row.Cells.Add(cell)
                    cell.DataBind()
                Next
                index += 1
            Next
        End Sub

    End Class

    Public Class GridNeedDataSourceEventArgs
        Inherits EventArgs
    End Class

    ''' <summary>Markup options that the page's code never reads: kept, with no behaviour.</summary>
    Public Class GridSettings
        Implements IAttributeAccessor

        Private ReadOnly _attributes As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public Property PagerStyle As GridSettings
        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public Property Selecting As GridSettings
        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public Property Resizing As GridSettings
        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public Property CollapseAnimation As GridSettings

        Public Function GetAttribute(key As String) As String Implements IAttributeAccessor.GetAttribute
            Dim value As String = Nothing
            _attributes.TryGetValue(key, value)
            Return value
        End Function

        Public Sub SetAttribute(key As String, value As String) Implements IAttributeAccessor.SetAttribute
            _attributes(key) = value
        End Sub

    End Class

    Public Class GridTableView
        Inherits GridSettings

        <PersistenceMode(PersistenceMode.InnerProperty)>
        Public Property Columns As New List(Of GridTemplateColumn)
    End Class

    Public Class GridTemplateColumn
        Inherits GridSettings

        Public Property HeaderText As String = ""
        <PersistenceMode(PersistenceMode.InnerProperty), TemplateContainer(GetType(GridDataItem))>
        Public Property ItemTemplate As ITemplate
        Public ReadOnly Property HeaderStyle As New TableItemStyle
        Public ReadOnly Property ItemStyle As New TableItemStyle
    End Class

    ''' <summary>The cell that a column's ItemTemplate is made in; DataItem is its data row.</summary>
    Public Class GridDataItem
        Inherits TableCell
        Implements INamingContainer, IDataItemContainer

        Public Sub New(dataItem As Object, index As Integer)
            Me.DataItem = dataItem
            DataItemIndex = index
        End Sub

        Public ReadOnly Property DataItem As Object Implements IDataItemContainer.DataItem
        Public ReadOnly Property DataItemIndex As Integer Implements IDataItemContainer.DataItemIndex

        Public ReadOnly Property DisplayIndex As Integer Implements IDataItemContainer.DisplayIndex
            Get
                Return DataItemIndex
            End Get
        End Property

    End Class

End Namespace
