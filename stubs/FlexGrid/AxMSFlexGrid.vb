' Stand-in for the MSFlexGrid ActiveX control's wrapper (AxMSFlexGridLib.AxMSFlexGrid): a text grid
' over a DataGridView with the members the parts call, in both styles they use (TextMatrix(r, c) and
' ColWidth(i) as properties, and AxImp's get_TextMatrix/set_TextMatrix/set_ColWidth methods).

Namespace AxMSFlexGridLib

    ''' <summary>The cells as properties (the style of most callers). AxImp's get_/set_ methods
    ''' take the names of these accessors, so they stand in the derived class.</summary>
    Public MustInherit Class AxMSFlexGridCells
        Inherits UserControl

        Protected ReadOnly m_grid As New DataGridView

        Public Property TextMatrix(ByVal row As Integer, ByVal col As Integer) As String
            Get
                Return CStr(m_grid.Rows(row).Cells(col).Value & "")
            End Get
            Set(ByVal value As String)
                m_grid.Rows(row).Cells(col).Value = value
            End Set
        End Property

        ''' <summary>Width in twips (15 to a pixel).</summary>
        Public Property ColWidth(ByVal index As Integer) As Integer
            Get
                Return m_grid.Columns(index).Width * 15
            End Get
            Set(ByVal value As Integer)
                m_grid.Columns(index).Width = Math.Max(value \ 15, 2)
            End Set
        End Property

    End Class

    ''' <summary>The grid: Rows x Cols text cells; row 0 is the fixed (header) row. Row/Col and
    ''' RowSel/ColSel are the current cell and the selected range that CellFontBold and
    ''' CellAlignment apply to; a click on a cell below the fixed row makes it current and raises
    ''' Click (DoubleClick for a double click).</summary>
    Public Class AxMSFlexGrid
        Inherits AxMSFlexGridCells
        Implements System.ComponentModel.ISupportInitialize

        Private m_row As Integer
        Private m_col As Integer
        Private m_rowSel As Integer
        Private m_colSel As Integer
        Private m_ocxState As AxHost.State

        Public Sub New()
            m_grid.Dock = DockStyle.Fill
            m_grid.ReadOnly = True
            m_grid.AllowUserToAddRows = False
            m_grid.AllowUserToDeleteRows = False
            m_grid.RowHeadersVisible = False
            m_grid.ColumnHeadersVisible = False
            m_grid.SelectionMode = DataGridViewSelectionMode.CellSelect
            Controls.Add(m_grid)
            ' The designer's OcxState is lost (a blank placeholder): the parts write three
            ' columns into the land use and slope grids without setting Cols, so it starts with
            ' three.
            Cols = 3
            Rows = 2
            AddHandler m_grid.CellClick, AddressOf Grid_CellClick
            AddHandler m_grid.CellDoubleClick, AddressOf Grid_CellDoubleClick
        End Sub

        Public Property Rows() As Integer
            Get
                Return m_grid.RowCount
            End Get
            Set(ByVal value As Integer)
                m_grid.RowCount = value
                m_grid.Rows(0).DefaultCellStyle.BackColor = SystemColors.Control
            End Set
        End Property

        Public Property Cols() As Integer
            Get
                Return m_grid.ColumnCount
            End Get
            Set(ByVal value As Integer)
                m_grid.ColumnCount = value
            End Set
        End Property

        Public Shadows Function get_TextMatrix(ByVal row As Integer, ByVal col As Integer) As String
            Return TextMatrix(row, col)
        End Function

        Public Shadows Sub set_TextMatrix(ByVal row As Integer, ByVal col As Integer, ByVal value As String)
            TextMatrix(row, col) = value
        End Sub

        ''' <summary>Width in twips (15 to a pixel).</summary>
        Public Shadows Sub set_ColWidth(ByVal index As Integer, ByVal value As Integer)
            ColWidth(index) = value
        End Sub

        ''' <summary>Setting Row (Col) also collapses RowSel (ColSel) to it, as the control does.</summary>
        Public Property Row() As Integer
            Get
                Return m_row
            End Get
            Set(ByVal value As Integer)
                m_row = value
                m_rowSel = value
            End Set
        End Property

        Public Property Col() As Integer
            Get
                Return m_col
            End Get
            Set(ByVal value As Integer)
                m_col = value
                m_colSel = value
            End Set
        End Property

        Public Property RowSel() As Integer
            Get
                Return m_rowSel
            End Get
            Set(ByVal value As Integer)
                m_rowSel = value
            End Set
        End Property

        Public Property ColSel() As Integer
            Get
                Return m_colSel
            End Get
            Set(ByVal value As Integer)
                m_colSel = value
            End Set
        End Property

        Public WriteOnly Property CellFontBold() As Boolean
            Set(ByVal value As Boolean)
                For Each pCell As DataGridViewCell In SelectedRange()
                    pCell.Style.Font = New Font(m_grid.Font, If(value, FontStyle.Bold, FontStyle.Regular))
                Next
            End Set
        End Property

        ''' <summary>0-8: left/centre/right by top/centre/bottom (4 = centre-centre); 9 general.</summary>
        Public WriteOnly Property CellAlignment() As Short
            Set(ByVal value As Short)
                Dim alignments() As DataGridViewContentAlignment = {
                    DataGridViewContentAlignment.TopLeft, DataGridViewContentAlignment.MiddleLeft, DataGridViewContentAlignment.BottomLeft,
                    DataGridViewContentAlignment.TopCenter, DataGridViewContentAlignment.MiddleCenter, DataGridViewContentAlignment.BottomCenter,
                    DataGridViewContentAlignment.TopRight, DataGridViewContentAlignment.MiddleRight, DataGridViewContentAlignment.BottomRight,
                    DataGridViewContentAlignment.NotSet}
                For Each pCell As DataGridViewCell In SelectedRange()
                    pCell.Style.Alignment = alignments(value)
                Next
            End Set
        End Property

        ''' <summary>Empties every cell and drops its formatting; Rows and Cols stay.</summary>
        Public Sub Clear()
            For Each pRow As DataGridViewRow In m_grid.Rows
                For Each pCell As DataGridViewCell In pRow.Cells
                    pCell.Value = Nothing
                    pCell.Style = Nothing
                Next
            Next
        End Sub

        ''' <summary>Adds a row at the end; the tab-separated parts fill its cells from column 0.</summary>
        Public Sub AddItem(ByVal item As String)
            Dim parts() As String = item.Split(ControlChars.Tab)
            Rows = Rows + 1
            For i As Integer = 0 To Math.Min(parts.Length, Cols) - 1
                TextMatrix(Rows - 1, i) = parts(i)
            Next
        End Sub

        ''' <summary>The state the designer stores in resources; kept, not read.</summary>
        Public Property OcxState() As AxHost.State
            Get
                Return m_ocxState
            End Get
            Set(ByVal value As AxHost.State)
                m_ocxState = value
            End Set
        End Property

        Public Sub BeginInit() Implements System.ComponentModel.ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements System.ComponentModel.ISupportInitialize.EndInit
        End Sub

        Private Iterator Function SelectedRange() As IEnumerable(Of DataGridViewCell)
            For r As Integer = Math.Min(m_row, m_rowSel) To Math.Max(m_row, m_rowSel)
                For c As Integer = Math.Min(m_col, m_colSel) To Math.Max(m_col, m_colSel)
                    Yield m_grid.Rows(r).Cells(c)
                Next
            Next
        End Function

        Private Sub Grid_CellClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            If e.RowIndex < 1 Or e.ColumnIndex < 0 Then Return
            Row = e.RowIndex
            Col = e.ColumnIndex
            OnClick(EventArgs.Empty)
            RaiseEvent ClickEvent(Me, EventArgs.Empty)
        End Sub

        ''' <summary>The control's Click under the name C# callers use.</summary>
        Public Event ClickEvent As EventHandler

        Private Sub Grid_CellDoubleClick(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
            If e.RowIndex < 1 Or e.ColumnIndex < 0 Then Return
            OnDoubleClick(EventArgs.Empty)
        End Sub

    End Class

End Namespace
