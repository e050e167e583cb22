' Stand-in for the Syncfusion grid controls (v16.4): the enumerations, names and plain setting
' holders the callers use.
Namespace Syncfusion.Windows.Forms
    ''' <summary>
    ''' Syncfusion's GridVisualStyles has many more styles, such as Metro and the Office 2007 and
    ''' 2010 ones, but only these two exist in this stub.
    ''' </summary>
    Public Enum GridVisualStyles
        Office2016White
        Office2016Colorful
    End Enum
End Namespace

Namespace Syncfusion.Windows.Forms.Grid
    ''' <summary>
    ''' Syncfusion's GridSelectionFlags also has column, table, multiple-range and keyboard flags,
    ''' but this stub keeps four, so its numeric values need not match the library's.
    ''' </summary>
    <Flags> Public Enum GridSelectionFlags
        None = 0
        Row = 1
        Cell = 2
        AlphaBlend = 4
    End Enum
    Public Enum GridHorizontalAlignment
        Left
        Center
        Right
    End Enum
    Public Enum GridVerticalAlignment
        Top
        Middle
        Bottom
    End Enum
    Public Enum GridShowButtons
        Hide
        Show
    End Enum
    Public Enum GridShowCurrentCellBorder
        GrayWhenLostFocus
        GridSkinStyle
    End Enum
    Public NotInheritable Class GridCellTypeName
        Public Const TextBox As String = "TextBox"
        Public Const CheckBox As String = "CheckBox"
    End Class

    ''' <summary>A column's look: alignment, .NET format string, cell type (a CheckBox draws a tick box).</summary>
    Public Class GridStyleInfo
        Friend Changed As Action
        Private mH As GridHorizontalAlignment, mV As GridVerticalAlignment = GridVerticalAlignment.Middle
        Private mFormat As String = "", mCellType As String = ""
        Public Property ShowButtons As GridShowButtons
        Public Property ValueMember As String
        Public Property HorizontalAlignment As GridHorizontalAlignment
            Get
                Return mH
            End Get
            Set(v As GridHorizontalAlignment)
                mH = v : Changed?.Invoke()
            End Set
        End Property
        Public Property VerticalAlignment As GridVerticalAlignment
            Get
                Return mV
            End Get
            Set(v As GridVerticalAlignment)
                mV = v : Changed?.Invoke()
            End Set
        End Property
        Public Property Format As String
            Get
                Return mFormat
            End Get
            Set(v As String)
                mFormat = v : Changed?.Invoke()
            End Set
        End Property
        Public Property CellType As String
            Get
                Return mCellType
            End Get
            Set(v As String)
                mCellType = v : Changed?.Invoke()
            End Set
        End Property
    End Class

    ''' <summary>The model behind the grid; only its options (selection colour) are used.</summary>
    Public Class GridModel
        Public ReadOnly Property Options As New GridModelOptions
    End Class
    Public Class GridModelOptions
        Friend Changed As Action
        Private mColor As Color = Color.FromArgb(64, 0, 120, 215)
        Public Property AlphaBlendSelectionColor As Color
            Get
                Return mColor
            End Get
            Set(v As Color)
                mColor = v : Changed?.Invoke()
            End Set
        End Property
    End Class
End Namespace

Namespace Syncfusion.Windows.Forms.Grid.Grouping
    Public Enum GridListBoxSelectionColorOptions
        AlwaysBlue
        ApplySelectionColor
    End Enum

    Public Class GridTableOptions
        Friend Changed As Action
        Private mSel As GridSelectionFlags = GridSelectionFlags.Cell, mMode As SelectionMode = SelectionMode.One, mSort As Boolean = True
        Public Property ListBoxSelectionColorOptions As GridListBoxSelectionColorOptions
        Public Property AllowSelection As GridSelectionFlags
            Get
                Return mSel
            End Get
            Set(v As GridSelectionFlags)
                mSel = v : Changed?.Invoke()
            End Set
        End Property
        Public Property ListBoxSelectionMode As SelectionMode
            Get
                Return mMode
            End Get
            Set(v As SelectionMode)
                mMode = v : Changed?.Invoke()
            End Set
        End Property
        ''' <summary>A click on a column header sorts by that column.</summary>
        Public Property AllowSortColumns As Boolean
            Get
                Return mSort
            End Get
            Set(v As Boolean)
                mSort = v : Changed?.Invoke()
            End Set
        End Property
    End Class

    Public Class GridGroupOptions
        Friend Changed As Action
        Private mFilter As Boolean
        Public Property ShowCaption As Boolean = True
        Public Property ShowAddNewRecordBeforeDetails As Boolean
        ''' <summary>With a GridDynamicFilter wired, a row of text boxes under the headers filters the rows.</summary>
        Public Property ShowFilterBar As Boolean
            Get
                Return mFilter
            End Get
            Set(v As Boolean)
                mFilter = v : Changed?.Invoke()
            End Set
        End Property
    End Class
End Namespace

Namespace Syncfusion.Grouping
    <Flags> Public Enum EngineOptimizations
        None = 0
        DisableCounters = 1
    End Enum

    Public Class TableDescriptor
        Friend Changed As Action
        Private mEdit As Boolean = True, mNew As Boolean = True, mRemove As Boolean = True
        Public Property AllowEdit As Boolean
            Get
                Return mEdit
            End Get
            Set(v As Boolean)
                mEdit = v : Changed?.Invoke()
            End Set
        End Property
        Public Property AllowNew As Boolean
            Get
                Return mNew
            End Get
            Set(v As Boolean)
                mNew = v : Changed?.Invoke()
            End Set
        End Property
        Public Property AllowRemove As Boolean
            Get
                Return mRemove
            End Get
            Set(v As Boolean)
                mRemove = v : Changed?.Invoke()
            End Set
        End Property
    End Class
End Namespace

Namespace Syncfusion.GridHelperClasses
    ''' <summary>Wired to a grid, the filter bar becomes a row of text boxes: a row stays when each
    ''' column's text is found in the row's value.</summary>
    Public Class GridDynamicFilter
        ''' <summary>
        ''' In this stub WireGrid only sets a flag on the grid, whereas Syncfusion's
        ''' GridDynamicFilter subscribes to the grid's events so that text typed in the filter bar
        ''' filters the records.
        ''' </summary>
        Public Sub WireGrid(grid As Syncfusion.Windows.Forms.Grid.Grouping.GridGroupingControl)
            grid.DynamicFilter = True
        End Sub
    End Class
End Namespace
