' Stand-in for the Syncfusion grid controls (v16.4): the grouping engine's records, each a row of
' the DataTable bound to the grid.
Imports Syncfusion.Windows.Forms.Grid.Grouping

Namespace Syncfusion.Grouping
    Public Class Record
        Private ReadOnly Row As DataRow, Grid As GridGroupingControl
        Friend Sub New(r As DataRow, g As GridGroupingControl)
            Row = r : Grid = g
        End Sub
        Public Function GetValue(column As String) As Object
            Return Row(column)
        End Function
        ''' <summary>Writes to the bound row (the grid shows it); a text column takes the value's text.</summary>
        Public Sub SetValue(column As String, value As Object)
            If value Is Nothing Then value = DBNull.Value
            If Row.Table.Columns(column).DataType Is GetType(String) AndAlso Not IsDBNull(value) Then value = value.ToString
            Row(column) = value
        End Sub
        Public Sub SetCurrent()
            Grid.MakeCurrent(Row)
        End Sub
    End Class

    ''' <summary>The records of a DataView, in its order.</summary>
    Public Class RecordCollection
        Private ReadOnly View As DataView, Grid As GridGroupingControl
        Friend Sub New(v As DataView, g As GridGroupingControl)
            View = v : Grid = g
        End Sub
        Public ReadOnly Property Count As Integer
            Get
                Return If(View Is Nothing, 0, View.Count)
            End Get
        End Property
        Default Public ReadOnly Property Item(index As Integer) As Record
            Get
                Return New Record(View(index).Row, Grid)
            End Get
        End Property
    End Class
End Namespace
