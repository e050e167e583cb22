' Stand-in for the Syncfusion grid controls (GridGroupingControl, v16.4), built on the Windows
' Forms DataGridView: binds a DataTable through a DataView, which the header sort and the filter
' bar drive.
Imports Syncfusion.Grouping

Namespace Syncfusion.Windows.Forms.Grid.Grouping

    Public Class GridGroupingControl
        Inherits DataGridView
        Const FilterH As Integer = 22
        Friend View As DataView, AllRows As DataView, DynamicFilter As Boolean
        Private mSource As Object, Boxes As New Dictionary(Of String, TextBox)

        Public ReadOnly Property TableDescriptor As New GridTableDescriptor(Me)
        Public ReadOnly Property Table As New GridTable(Me)
        Public ReadOnly Property TableOptions As New GridTableOptions With {.Changed = AddressOf ApplySettings}
        Public ReadOnly Property TopLevelGroupOptions As New GridGroupOptions With {.Changed = AddressOf ApplySettings}
        Public ReadOnly Property TableModel As New GridModel
        ''' <summary>
        ''' Only stored, with no effect on drawing. In Syncfusion, this setting chooses the visual
        ''' style the grid is painted in.
        ''' </summary>
        Public Property GridVisualStyles As GridVisualStyles
        Public Property EnableAutoSize As Boolean
        Public Property AllowedOptimizations As EngineOptimizations
        ''' <summary>
        ''' Only stored. The DataGridView draws its own current-cell focus as usual. In Syncfusion,
        ''' this setting decides when the current cell's border is shown.
        ''' </summary>
        Public Property ShowCurrentCellBorderBehavior As GridShowCurrentCellBorder
        Public Property UseRightToLeftCompatibleTextBox As Boolean
        Public Property VersionInfo As String

        Public Sub New()
            AutoGenerateColumns = False
            AllowUserToResizeRows = False
            RowHeadersWidth = 20
            RowHeadersWidthSizeMode = DataGridViewRowHeadersWidthSizeMode.DisableResizing
            ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
            BackgroundColor = SystemColors.Window
            TableModel.Options.Changed = AddressOf ApplySettings
            ApplySettings()
        End Sub

        Public Property AlphaBlendSelectionColor As Color
            Get
                Return TableModel.Options.AlphaBlendSelectionColor
            End Get
            Set(v As Color)
                TableModel.Options.AlphaBlendSelectionColor = v
            End Set
        End Property

        ''' <summary>A DataTable (or DataView); one column descriptor per table column.</summary>
        Public Shadows Property DataSource As Object
            Get
                Return mSource
            End Get
            Set(value As Object)
                mSource = value
                Dim t = If(TypeOf value Is DataView, DirectCast(value, DataView).Table, TryCast(value, DataTable))
                MyBase.DataSource = Nothing
                For Each b In Boxes.Values : b.Dispose() : Next
                Boxes.Clear() : Columns.Clear()
                TableDescriptor.Columns.Load(t)
                View = Nothing : AllRows = Nothing
                If t Is Nothing Then Return
                View = New DataView(t) : AllRows = New DataView(t)
                ApplySettings()
                MyBase.DataSource = View
            End Set
        End Property

        Friend Sub ApplySettings()
            Dim filter = DynamicFilter AndAlso TopLevelGroupOptions.ShowFilterBar AndAlso View IsNot Nothing
            AllowUserToAddRows = TableDescriptor.AllowNew
            AllowUserToDeleteRows = TableDescriptor.AllowRemove
            SelectionMode = If((TableOptions.AllowSelection And GridSelectionFlags.Row) <> 0, DataGridViewSelectionMode.FullRowSelect, DataGridViewSelectionMode.CellSelect)
            MultiSelect = TableOptions.ListBoxSelectionMode >= System.Windows.Forms.SelectionMode.MultiSimple
            If Table.DefaultRecordRowHeight > 0 Then
                RowTemplate.Height = Table.DefaultRecordRowHeight
                For Each r As DataGridViewRow In Rows : r.Height = Table.DefaultRecordRowHeight : Next
            End If
            ColumnHeadersHeight = If(Table.DefaultColumnHeaderRowHeight > 0, Table.DefaultColumnHeaderRowHeight, 22) + If(filter, FilterH, 0)
            ' The selection colour is laid over white with its alpha, as the DataGridView does not blend.
            Dim c = TableModel.Options.AlphaBlendSelectionColor, a = c.A / 255.0
            Dim s = Color.FromArgb(CInt(c.R * a + 255 * (1 - a)), CInt(c.G * a + 255 * (1 - a)), CInt(c.B * a + 255 * (1 - a)))
            DefaultCellStyle.SelectionBackColor = s
            DefaultCellStyle.SelectionForeColor = If(s.GetBrightness() < 0.5, Color.White, Color.Black)
            For Each d In TableDescriptor.Columns : ApplyColumn(d) : Next
            LayoutFilter()
        End Sub

        ''' <summary>Makes (or remakes, when the cell type changes) the column and applies its settings.</summary>
        Friend Sub ApplyColumn(d As GridColumnDescriptor)
            If View Is Nothing Then Return
            Dim st = d.Appearance.AnyRecordFieldCell
            Dim chk = st.CellType = GridCellTypeName.CheckBox OrElse (st.CellType = "" AndAlso d.DataType Is GetType(Boolean))
            Dim c = If(Columns.Contains(d.Name), Columns(d.Name), Nothing)
            If c Is Nothing OrElse (TypeOf c Is DataGridViewCheckBoxColumn) <> chk Then
                Dim i = If(c Is Nothing, Columns.Count, c.Index)
                If c IsNot Nothing Then Columns.Remove(c)
                c = If(chk, New DataGridViewCheckBoxColumn() With {.CellTemplate = New TickCell}, New DataGridViewTextBoxColumn())
                c.Name = d.Name : c.DataPropertyName = d.Name
                Columns.Insert(i, c)
            End If
            c.Width = d.Width : c.HeaderText = d.HeaderText
            ' Tick boxes are toggled here (OnCellMouseClick), not by the DataGridView's own edit.
            c.ReadOnly = chk OrElse d.ReadOnly OrElse Not TableDescriptor.AllowEdit
            c.SortMode = If(TableOptions.AllowSortColumns, DataGridViewColumnSortMode.Automatic, DataGridViewColumnSortMode.NotSortable)
            c.DefaultCellStyle.Alignment = CType(1 << (st.VerticalAlignment * 4 + st.HorizontalAlignment), DataGridViewContentAlignment)
            c.DefaultCellStyle.Format = st.Format
            LayoutFilter()
        End Sub

        Private Function CanToggle(col As Integer, row As Integer) As Boolean
            If col < 0 OrElse row < 0 OrElse View Is Nothing OrElse row >= View.Count OrElse Not TypeOf Columns(col) Is DataGridViewCheckBoxColumn Then Return False
            Dim d = TableDescriptor.Columns(Columns(col).Name)
            Return d IsNot Nothing AndAlso Not d.ReadOnly AndAlso TableDescriptor.AllowEdit
        End Function

        Private Sub Toggle(col As Integer, row As Integer)
            Dim r As New Record(View(row).Row, Me), n = Columns(col).Name
            r.SetValue(n, Not IsTrue(r.GetValue(n)))
        End Sub

        Friend Shared Function IsTrue(v As Object) As Boolean
            If TypeOf v Is Boolean Then Return v
            Dim s = If(IsDBNull(v) OrElse v Is Nothing, "", v.ToString.Trim)
            Return s.Equals("True", StringComparison.OrdinalIgnoreCase) OrElse s = "1" OrElse s = "-1"
        End Function

        Protected Overrides Sub OnCellMouseClick(e As DataGridViewCellMouseEventArgs)
            MyBase.OnCellMouseClick(e)
            If e.Button = MouseButtons.Left AndAlso CanToggle(e.ColumnIndex, e.RowIndex) Then Toggle(e.ColumnIndex, e.RowIndex)
        End Sub

        Protected Overrides Sub OnKeyDown(e As KeyEventArgs)
            If e.KeyData = Keys.Space AndAlso CurrentCell IsNot Nothing AndAlso CanToggle(CurrentCell.ColumnIndex, CurrentCell.RowIndex) Then
                Toggle(CurrentCell.ColumnIndex, CurrentCell.RowIndex) : e.Handled = True
            End If
            MyBase.OnKeyDown(e)
        End Sub

        ''' <summary>Enter and Escape reach the KeyDown handlers first; unhandled, they do what the DataGridView does.</summary>
        Protected Overrides Function ProcessDialogKey(keyData As Keys) As Boolean
            If (keyData = Keys.Enter OrElse keyData = Keys.Escape) AndAlso Not IsCurrentCellInEditMode Then
                Dim e As New KeyEventArgs(keyData)
                OnKeyDown(e)
                If e.Handled Then Return True
            End If
            Return MyBase.ProcessDialogKey(keyData)
        End Function

        ''' <summary>A tick column over text ("True"/"False") or Boolean values shows ticked for True.</summary>
        Protected Overrides Sub OnCellFormatting(e As DataGridViewCellFormattingEventArgs)
            If e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 AndAlso TypeOf Columns(e.ColumnIndex) Is DataGridViewCheckBoxColumn Then
                e.Value = IsTrue(e.Value) : e.FormattingApplied = True
            End If
            MyBase.OnCellFormatting(e)
        End Sub

        ''' <summary>With the filter bar, the header text is drawn in the part above the filter box; a record's
        ''' text with an ampersand is drawn as it is, not as a mnemonic.</summary>
        Protected Overrides Sub OnCellPainting(e As DataGridViewCellPaintingEventArgs)
            MyBase.OnCellPainting(e)
            If Not e.Handled AndAlso e.RowIndex >= 0 AndAlso e.ColumnIndex >= 0 AndAlso TypeOf e.FormattedValue Is String AndAlso CStr(e.FormattedValue).Contains("&") Then
                e.Paint(e.ClipBounds, DataGridViewPaintParts.All And Not DataGridViewPaintParts.ContentForeground)
                Dim sel = (e.State And DataGridViewElementStates.Selected) <> 0, a = e.CellStyle.Alignment.ToString()
                TextRenderer.DrawText(e.Graphics, CStr(e.FormattedValue), e.CellStyle.Font, Rectangle.Inflate(e.CellBounds, -2, 0),
                                      If(sel, e.CellStyle.SelectionForeColor, e.CellStyle.ForeColor), TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix Or
                                      If(a.EndsWith("Right"), TextFormatFlags.Right, If(a.EndsWith("Center"), TextFormatFlags.HorizontalCenter, TextFormatFlags.Left)))
                e.Handled = True
                Return
            End If
            If e.Handled OrElse e.RowIndex <> -1 OrElse e.ColumnIndex < 0 OrElse Not Boxes.ContainsKey(Columns(e.ColumnIndex).Name) Then Return
            If Not Boxes(Columns(e.ColumnIndex).Name).Visible Then Return
            e.PaintBackground(e.ClipBounds, False)
            Dim t = CStr(e.FormattedValue) & If(SortedColumn Is Columns(e.ColumnIndex), If(SortOrder = SortOrder.Descending, " ▼", " ▲"), "")
            TextRenderer.DrawText(e.Graphics, t, e.CellStyle.Font, New Rectangle(e.CellBounds.X + 2, e.CellBounds.Y, e.CellBounds.Width - 4, e.CellBounds.Height - FilterH),
                                  e.CellStyle.ForeColor, TextFormatFlags.VerticalCenter Or TextFormatFlags.EndEllipsis Or TextFormatFlags.NoPrefix)
            e.Handled = True
        End Sub

        Friend Sub MakeCurrent(r As DataRow)
            If View Is Nothing Then Return
            Dim c = Columns.Cast(Of DataGridViewColumn).Where(Function(k) k.Visible).OrderBy(Function(k) k.DisplayIndex).FirstOrDefault
            For i = 0 To Math.Min(View.Count, Rows.Count) - 1
                If View(i).Row Is r Then
                    If c IsNot Nothing Then CurrentCell = Rows(i).Cells(c.Index)
                    Return
                End If
            Next
        End Sub

        ' ---- filter bar: a text box per filtered column, in the lower part of its header ----
        Friend Sub LayoutFilter()
            Dim show = DynamicFilter AndAlso TopLevelGroupOptions.ShowFilterBar AndAlso View IsNot Nothing
            Dim left = If(RowHeadersVisible, RowHeadersWidth, 0), x = left - HorizontalScrollingOffset
            For Each c In Columns.Cast(Of DataGridViewColumn).Where(Function(k) k.Visible).OrderBy(Function(k) k.DisplayIndex)
                Dim d = TableDescriptor.Columns(c.Name), tb As TextBox = Nothing
                If show AndAlso d IsNot Nothing AndAlso d.AllowFilter Then
                    If Not Boxes.TryGetValue(c.Name, tb) Then
                        tb = New TextBox With {.AutoSize = False, .BorderStyle = BorderStyle.FixedSingle}
                        AddHandler tb.TextChanged, AddressOf ApplyFilter
                        Boxes(c.Name) = tb : Controls.Add(tb)
                    End If
                    Dim l = Math.Max(x, left), w = x + c.Width - l
                    tb.SetBounds(l + 1, ColumnHeadersHeight - FilterH + 1, w - 2, FilterH - 3)
                    tb.Visible = w > 4
                ElseIf Boxes.TryGetValue(c.Name, tb) Then
                    tb.Visible = False
                End If
                x += c.Width
            Next
        End Sub

        ''' <summary>Keeps the rows whose value, as text, holds each filter box's text.</summary>
        Private Sub ApplyFilter(sender As Object, e As EventArgs)
            Dim parts As New List(Of String)
            For Each kv In Boxes
                If kv.Value.Text = "" Then Continue For
                Dim pat = String.Concat(kv.Value.Text.Select(Function(ch) If("[]*%".Contains(ch), "[" & ch & "]", ch.ToString))).Replace("'", "''")
                parts.Add(String.Format("Convert([{0}], 'System.String') LIKE '%{1}%'", kv.Key.Replace("\", "\\").Replace("]", "\]"), pat))
            Next
            View.RowFilter = String.Join(" AND ", parts)
        End Sub

        Protected Overrides Sub OnScroll(e As ScrollEventArgs)
            MyBase.OnScroll(e) : LayoutFilter()
        End Sub
        Protected Overrides Sub OnColumnWidthChanged(e As DataGridViewColumnEventArgs)
            MyBase.OnColumnWidthChanged(e) : LayoutFilter()
        End Sub
        Protected Overrides Sub OnColumnDisplayIndexChanged(e As DataGridViewColumnEventArgs)
            MyBase.OnColumnDisplayIndexChanged(e) : LayoutFilter()
        End Sub
        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e) : LayoutFilter()
        End Sub
    End Class

    ''' <summary>A tick box drawn from the value, be it Boolean or the text True/False.</summary>
    Friend Class TickCell
        Inherits DataGridViewCheckBoxCell
        Protected Overrides Sub Paint(g As Graphics, clip As Rectangle, b As Rectangle, row As Integer, st As DataGridViewElementStates, value As Object, formatted As Object,
                                      err As String, style As DataGridViewCellStyle, border As DataGridViewAdvancedBorderStyle, parts As DataGridViewPaintParts)
            MyBase.Paint(g, clip, b, row, st, value, formatted, err, style, border, parts And Not DataGridViewPaintParts.ContentForeground)
            If (parts And DataGridViewPaintParts.ContentForeground) = 0 Then Return
            CheckBoxRenderer.DrawCheckBox(g, New Point(b.X + (b.Width - 13) \ 2, b.Y + (b.Height - 13) \ 2),
                If(GridGroupingControl.IsTrue(value), VisualStyles.CheckBoxState.CheckedNormal, VisualStyles.CheckBoxState.UncheckedNormal))
        End Sub
    End Class

    Public Class GridTable
        Private ReadOnly G As GridGroupingControl
        Private mRow, mHead As Integer
        Friend Sub New(g As GridGroupingControl)
            Me.G = g
        End Sub
        ''' <summary>Every row, in the order shown (the header sort), the filter aside.</summary>
        Public ReadOnly Property Records As RecordCollection
            Get
                If G.AllRows IsNot Nothing AndAlso G.AllRows.Sort <> G.View.Sort Then G.AllRows.Sort = G.View.Sort
                Return New RecordCollection(G.AllRows, G)
            End Get
        End Property
        ''' <summary>The rows the filter bar leaves, in the order shown.</summary>
        Public ReadOnly Property FilteredRecords As RecordCollection
            Get
                Return New RecordCollection(G.View, G)
            End Get
        End Property
        Public ReadOnly Property CurrentRecord As Record
            Get
                Dim c = G.CurrentCell
                If c Is Nothing OrElse G.View Is Nothing OrElse c.RowIndex < 0 OrElse c.RowIndex >= G.View.Count Then Return Nothing
                Return New Record(G.View(c.RowIndex).Row, G)
            End Get
        End Property
        Public Property DefaultRecordRowHeight As Integer
            Get
                Return mRow
            End Get
            Set(v As Integer)
                mRow = v : G.ApplySettings()
            End Set
        End Property
        Public Property DefaultColumnHeaderRowHeight As Integer
            Get
                Return mHead
            End Get
            Set(v As Integer)
                mHead = v : G.ApplySettings()
            End Set
        End Property
    End Class

    Public Class GridTableDescriptor
        Inherits TableDescriptor
        Public ReadOnly Property Columns As GridColumnDescriptorCollection
        Friend Sub New(g As GridGroupingControl)
            Columns = New GridColumnDescriptorCollection(g)
            Changed = AddressOf g.ApplySettings
        End Sub
    End Class

    Public Class GridColumnDescriptorCollection
        Private ReadOnly G As GridGroupingControl, List As New List(Of GridColumnDescriptor)
        Friend Sub New(g As GridGroupingControl)
            Me.G = g
        End Sub
        Friend Sub Load(t As DataTable)
            List.Clear()
            If t IsNot Nothing Then
                For Each c As DataColumn In t.Columns : List.Add(New GridColumnDescriptor(G, c)) : Next
            End If
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As GridColumnDescriptor
            Get
                Return List(index)
            End Get
        End Property
        Default Public ReadOnly Property Item(name As String) As GridColumnDescriptor
            Get
                Return List.FirstOrDefault(Function(d) String.Equals(d.Name, name, StringComparison.OrdinalIgnoreCase))
            End Get
        End Property
        Public Function GetEnumerator() As GridColumnDescriptorCollectionEnumerator
            Return New GridColumnDescriptorCollectionEnumerator(List)
        End Function
    End Class

    Public Class GridColumnDescriptorCollectionEnumerator
        Private ReadOnly List As List(Of GridColumnDescriptor)
        Private I As Integer = -1
        Friend Sub New(l As List(Of GridColumnDescriptor))
            List = l
        End Sub
        Public Function MoveNext() As Boolean
            I += 1 : Return I < List.Count
        End Function
        Public ReadOnly Property Current As GridColumnDescriptor
            Get
                Return List(I)
            End Get
        End Property
    End Class

    Public Class GridColumnDescriptor
        Private ReadOnly G As GridGroupingControl
        Private mWidth As Integer = 100, mHeader As String, mReadOnly, mFilter As Boolean
        Public ReadOnly Property Name As String
        Friend ReadOnly DataType As Type
        Public ReadOnly Property Appearance As New GridColumnAppearance
        Friend Sub New(g As GridGroupingControl, c As DataColumn)
            Me.G = g : Name = c.ColumnName : mHeader = c.ColumnName : DataType = c.DataType
            Appearance.AnyRecordFieldCell.Changed = AddressOf Upd
        End Sub
        Private Sub Upd()
            G.ApplyColumn(Me)
        End Sub
        Public Property Width As Integer
            Get
                Return mWidth
            End Get
            Set(v As Integer)
                mWidth = v : Upd()
            End Set
        End Property
        Public Property HeaderText As String
            Get
                Return mHeader
            End Get
            Set(v As String)
                mHeader = v : Upd()
            End Set
        End Property
        Public Property [ReadOnly] As Boolean
            Get
                Return mReadOnly
            End Get
            Set(v As Boolean)
                mReadOnly = v : Upd()
            End Set
        End Property
        Public Property AllowFilter As Boolean
            Get
                Return mFilter
            End Get
            Set(v As Boolean)
                mFilter = v : Upd()
            End Set
        End Property
    End Class

    Public Class GridColumnAppearance
        Public ReadOnly Property AnyRecordFieldCell As New GridStyleInfo
    End Class
End Namespace
