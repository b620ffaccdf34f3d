' Stand-in for the FlexCell grid control, built on the WinForms DataGridView. Row 0 is the header
' row and column 0 the number column, as in FlexCell: Rows counts the header row, Cell(0, c) is
' the header of column c and Cell(r, c) for r >= 1 is a data cell.
Public Enum AlignmentEnum
    flexAlignCenterCenter
End Enum

Public Enum CellTypeEnum
    flexCellTypeTextBox
    flexCellTypeCheckBox
End Enum

Public Class Grid
    Inherits UserControl

    Private ReadOnly _view As New DataGridView With {
        .Dock = DockStyle.Fill,
        .AllowUserToAddRows = False,
        .AllowUserToDeleteRows = False,
        .RowHeadersVisible = False
    }
    Private _extendLastCol As Boolean

    Public Sub New()
        Controls.Add(_view)
    End Sub

    Public Shadows Property DefaultFont As Font
        Get
            Return Font
        End Get
        Set(value As Font)
            Font = value
        End Set
    End Property

    Public Property MouseWheelSpeed As Short

    ''' <summary>
    ''' Kept only: the numbers show in column 0, where the program writes them.
    ''' </summary>
    Public Property DisplayRowNumber As Boolean

    ''' <summary>
    ''' The last column fills the rest of the grid's width once rows are added or bound.
    ''' </summary>
    Public Property ExtendLastCol As Boolean
        Get
            Return _extendLastCol
        End Get
        Set(value As Boolean)
            _extendLastCol = value
            ApplyExtendLastCol()
        End Set
    End Property

    Private Sub ApplyExtendLastCol()
        For Each viewColumn As DataGridViewColumn In _view.Columns
            Dim isLast = viewColumn.Index = _view.Columns.Count - 1
            viewColumn.AutoSizeMode = If(_extendLastCol AndAlso isLast, DataGridViewAutoSizeColumnMode.Fill, DataGridViewAutoSizeColumnMode.NotSet)
        Next
    End Sub

    Public Property Rows As Integer
        Get
            Return _view.Rows.Count + 1
        End Get
        Set(value As Integer)
            _view.RowCount = Math.Max(value - 1, 0)
        End Set
    End Property

    Public Property Cols As Integer
        Get
            Return _view.Columns.Count
        End Get
        Set(value As Integer)
            _view.ColumnCount = value
        End Set
    End Property

    ''' <summary>
    ''' Locked makes the whole grid read-only.
    ''' </summary>
    Public Property Locked As Boolean
        Get
            Return _view.ReadOnly
        End Get
        Set(value As Boolean)
            _view.ReadOnly = value
        End Set
    End Property

    ''' <summary>
    ''' Shows the rows and columns of a DataTable in place of the grid's content.
    ''' </summary>
    Public Property DataSource As Object
        Get
            Return _view.DataSource
        End Get
        Set(value As Object)
            NewFile()
            _view.DataSource = value
            ApplyExtendLastCol()
        End Set
    End Property

    ''' <summary>
    ''' Drops the content, data binding and locking, leaving an empty grid.
    ''' </summary>
    Public Sub NewFile()
        _view.DataSource = Nothing
        _view.Rows.Clear()
        _view.Columns.Clear()
        _view.ReadOnly = False
    End Sub

    ''' <summary>
    ''' Appends one empty row at the end. The item text is not split into cells.
    ''' </summary>
    Public Sub AddItem(item As String, redraw As Boolean)
        _view.Rows.Add()
        ApplyExtendLastCol()
    End Sub

    Public Function Cell(row As Integer, col As Integer) As Cell
        Return New Cell(_view, row, col)
    End Function

    Public Function Column(col As Integer) As Column
        Return New Column(_view, col)
    End Function
End Class

Public Class Cell
    Private ReadOnly _view As DataGridView
    Private ReadOnly _row As Integer
    Private ReadOnly _col As Integer

    Friend Sub New(view As DataGridView, row As Integer, col As Integer)
        _view = view
        _row = row
        _col = col
    End Sub

    ''' <summary>
    ''' A checkbox cell reads "1" when ticked and "0" when not, and is ticked by "1" or "true".
    ''' </summary>
    Public Property Text As String
        Get
            If _row = 0 Then Return _view.Columns(_col).HeaderText
            Dim viewCell = _view.Rows(_row - 1).Cells(_col)
            ' A checkbox the user just clicked may still be in edit mode, so its edited value counts.
            If TypeOf viewCell Is DataGridViewCheckBoxCell Then Return If(CBool(If(viewCell.EditedFormattedValue, False)), "1", "0")
            Return If(viewCell.Value Is Nothing, "", viewCell.Value.ToString())
        End Get
        Set(value As String)
            If _row = 0 Then
                _view.Columns(_col).HeaderText = value
            ElseIf TypeOf _view.Columns(_col) Is DataGridViewCheckBoxColumn Then
                _view.Rows(_row - 1).Cells(_col).Value = value = "1" OrElse value.ToLower() = "true"
            Else
                _view.Rows(_row - 1).Cells(_col).Value = value
            End If
        End Set
    End Property
End Class

Public Class Column
    Private ReadOnly _view As DataGridView
    Private ReadOnly _col As Integer

    Friend Sub New(view As DataGridView, col As Integer)
        _view = view
        _col = col
    End Sub

    Public Property Width As Integer
        Get
            Return _view.Columns(_col).Width
        End Get
        Set(value As Integer)
            _view.Columns(_col).Width = value
        End Set
    End Property

    Public Property Alignment As AlignmentEnum
        Get
            Return AlignmentEnum.flexAlignCenterCenter
        End Get
        Set(value As AlignmentEnum)
            _view.Columns(_col).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        End Set
    End Property

    ''' <summary>
    ''' A locked column is read-only.
    ''' </summary>
    Public Property Locked As Boolean
        Get
            Return _view.Columns(_col).ReadOnly
        End Get
        Set(value As Boolean)
            _view.Columns(_col).ReadOnly = value
        End Set
    End Property

    ''' <summary>
    ''' flexCellTypeCheckBox replaces the column with a checkbox column that keeps its header,
    ''' width, alignment and locking.
    ''' </summary>
    Public Property CellType As CellTypeEnum
        Get
            Return If(TypeOf _view.Columns(_col) Is DataGridViewCheckBoxColumn, CellTypeEnum.flexCellTypeCheckBox, CellTypeEnum.flexCellTypeTextBox)
        End Get
        Set(value As CellTypeEnum)
            If value = CellType Then Return
            Dim oldColumn = _view.Columns(_col)
            Dim newColumn As DataGridViewColumn = If(value = CellTypeEnum.flexCellTypeCheckBox, New DataGridViewCheckBoxColumn(), New DataGridViewTextBoxColumn())
            newColumn.HeaderText = oldColumn.HeaderText
            newColumn.Width = oldColumn.Width
            newColumn.ReadOnly = oldColumn.ReadOnly
            newColumn.DefaultCellStyle = oldColumn.DefaultCellStyle
            _view.Columns.RemoveAt(_col)
            _view.Columns.Insert(_col, newColumn)
        End Set
    End Property
End Class
