' Stand-in for Codejock's ReportControl ActiveX host (AxXtremeReportControl): a grid built on the
' framework's DataGridView that shows the records of XtremeReportControl and raises the events
' SYTEBEX handles.

Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms
Imports XtremeReportControl

Namespace AxXtremeReportControl

    Public Class _DReportControlEvents_BeforeDrawRowEvent
        Public row As ReportRow
        Public item As ReportRecordItem
        Public metrics As ReportRecordItemMetrics

        Public Sub New(ByVal row As ReportRow, ByVal item As ReportRecordItem, ByVal metrics As ReportRecordItemMetrics)
            Me.row = row
            Me.item = item
            Me.metrics = metrics
        End Sub
    End Class

    ''' <summary>shift is the ActiveX mask: 1 Shift, 2 Ctrl, 4 Alt.</summary>
    Public Class _DReportControlEvents_KeyDownEvent
        Public keyCode As Short
        Public shift As Short

        Public Sub New(ByVal keyCode As Short, ByVal shift As Short)
            Me.keyCode = keyCode
            Me.shift = shift
        End Sub
    End Class

    ''' <summary>button is the ActiveX mask: 1 left, 2 right, 4 middle.</summary>
    Public Class _DReportControlEvents_MouseDownEvent
        Public button As Short
        Public shift As Short
        Public x As Integer
        Public y As Integer

        Public Sub New(ByVal button As Short, ByVal shift As Short, ByVal x As Integer, ByVal y As Integer)
            Me.button = button
            Me.shift = shift
            Me.x = x
            Me.y = y
        End Sub
    End Class

    ''' <summary>Setting cancel keeps the item's old value.</summary>
    Public Class _DReportControlEvents_ValueChangingEvent
        Public row As ReportRow
        Public item As ReportRecordItem
        Public column As ReportColumn
        Public newValue As Object
        Public cancel As Boolean

        Public Sub New(ByVal row As ReportRow, ByVal item As ReportRecordItem, ByVal column As ReportColumn, ByVal newValue As Object)
            Me.row = row
            Me.item = item
            Me.column = column
            Me.newValue = newValue
        End Sub
    End Class

    ''' <summary>
    ''' The ActiveX host derives from AxHost. This stub is a plain Control showing a DataGridView in
    ''' virtual mode, so the ActiveX's own drawing and row grouping do not run here, and GroupsOrder
    ''' has no effect on the rows.
    ''' </summary>
    Public Class AxReportControl
        Inherits Control
        Implements ISupportInitialize

        Private WithEvents m_Grid As New DataGridView
        Private WithEvents m_Columns As New ReportColumns
        Private m_CustomDraw As Boolean
        Private m_Populating As Boolean
        Private m_Refused As Boolean

        Public Event BeforeDrawRow(ByVal sender As Object, ByVal e As _DReportControlEvents_BeforeDrawRowEvent)
        Public Event ColumnOrderChanged(ByVal sender As Object, ByVal e As EventArgs)
        Public Event KeyDownEvent(ByVal sender As Object, ByVal e As _DReportControlEvents_KeyDownEvent)
        Public Event MouseDownEvent(ByVal sender As Object, ByVal e As _DReportControlEvents_MouseDownEvent)
        Public Event SelectionChanged(ByVal sender As Object, ByVal e As EventArgs)
        Public Event ValueChanging(ByVal sender As Object, ByVal e As _DReportControlEvents_ValueChangingEvent)

        ''' <summary>The ActiveX's saved state; the grid keeps none.</summary>
        Public Property OcxState As AxHost.State
        Public ReadOnly Property PaintManager As New ReportPaintManager
        Public ReadOnly Property Records As New ReportRecords
        Public ReadOnly Property Rows As New ReportRows
        Public ReadOnly Property GroupsOrder As New ReportGroupsOrder
        Public ReadOnly Property Navigator As ReportNavigator

        Public Sub New()
            Navigator = New ReportNavigator(m_Grid)
            With m_Grid
                .Dock = DockStyle.Fill
                .VirtualMode = True
                .AllowUserToAddRows = False
                .AllowUserToDeleteRows = False
                .AllowUserToOrderColumns = True
                .AllowUserToResizeRows = False
                .RowHeadersVisible = False
                .SelectionMode = DataGridViewSelectionMode.FullRowSelect
                .MultiSelect = False
                .EditMode = DataGridViewEditMode.EditOnKeystrokeOrF2
                .EnableHeadersVisualStyles = False
            End With
            Controls.Add(m_Grid)
        End Sub

        Public ReadOnly Property Columns As ReportColumns
            Get
                Return m_Columns
            End Get
        End Property

        Public ReadOnly Property FocusedRow As ReportRow
            Get
                If m_Grid.CurrentCell Is Nothing Then Return Nothing
                Return Rows.Row(m_Grid.CurrentCell.RowIndex)
            End Get
        End Property

        Public ReadOnly Property FocusedColumn As ReportColumn
            Get
                If m_Grid.CurrentCell Is Nothing Then Return Nothing
                Return ColumnAt(m_Grid.CurrentCell.ColumnIndex)
            End Get
        End Property

        ''' <summary>
        ''' Only the before-draw-row flag has an effect in this stub. The ActiveX also raises its
        ''' other custom-draw events when their flags are set, and those flags are ignored here.
        ''' </summary>
        Public Sub SetCustomDraw(ByVal Flags As XTPReportCustomDraw)
            m_CustomDraw = (Flags And XTPReportCustomDraw.xtpCustomBeforeDrawRow) <> 0
        End Sub

        ''' <summary>Builds the rows from the records and the grid columns from the visible columns,
        ''' keeping the focused cell.</summary>
        Public Sub Populate()
            Dim oFocusedColumn As ReportColumn = FocusedColumn
            Dim iFocusedRow As Integer = If(m_Grid.CurrentCell Is Nothing, -1, m_Grid.CurrentCell.RowIndex)
            m_Populating = True
            Try
                Rows.List.Clear()
                For i As Integer = 0 To Records.Count - 1
                    Rows.List.Add(New ReportRow With {.Index = i, .Record = Records.Record(i)})
                Next
                m_Grid.RowCount = 0
                m_Grid.Columns.Clear()
                For Each oColumn As ReportColumn In m_Columns.List
                    If Not oColumn.Visible Then Continue For
                    Dim oGridColumn As New DataGridViewTextBoxColumn With {.HeaderText = oColumn.Caption, .Tag = oColumn, _
                        .ReadOnly = Not oColumn.Editable, .Resizable = If(oColumn.Resizable, DataGridViewTriState.True, DataGridViewTriState.False), _
                        .SortMode = DataGridViewColumnSortMode.NotSortable, .Width = Math.Max(oColumn.Width, 5)}
                    If oColumn.AutoSize Then oGridColumn.AutoSizeMode = DataGridViewAutoSizeColumnMode.Fill
                    If oColumn.Alignment = XTPColumnAlignment.xtpAlignmentCenter Then oGridColumn.DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
                    If oColumn.HeaderAlignment = XTPColumnAlignment.xtpAlignmentCenter Then oGridColumn.HeaderCell.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
                    m_Grid.Columns.Add(oGridColumn)
                Next
                m_Grid.RowCount = Rows.Count
                ApplyPaintManager()
                If iFocusedRow >= 0 And iFocusedRow < m_Grid.RowCount And m_Grid.ColumnCount > 0 Then
                    m_Grid.CurrentCell = m_Grid(Math.Max(GridColumnOf(oFocusedColumn), 0), iFocusedRow)
                End If
            Finally
                m_Populating = False
            End Try
        End Sub

        Public Sub EditItem(ByVal Row As ReportRow, ByVal Column As ReportColumn)
            If Row Is Nothing Or Column Is Nothing Then Exit Sub
            Dim iColumn As Integer = GridColumnOf(Column)
            If iColumn < 0 Or Row.Index >= m_Grid.RowCount Then Exit Sub
            m_Grid.CurrentCell = m_Grid(iColumn, Row.Index)
            m_Grid.BeginEdit(True)
        End Sub

        Public Function HitTest(ByVal x As Integer, ByVal y As Integer) As ReportHitTestInfo
            Dim oInfo As New ReportHitTestInfo
            Dim oGridHit As DataGridView.HitTestInfo = m_Grid.HitTest(x, y)
            Select Case oGridHit.Type
                Case DataGridViewHitTestType.Cell
                    oInfo.Row = Rows.Row(oGridHit.RowIndex)
                    oInfo.Ht = XTPReportHitTestInfoCode.xtpHitTestReportArea
                Case DataGridViewHitTestType.None
                    oInfo.Ht = XTPReportHitTestInfoCode.xtpHitTestReportArea
            End Select
            Return oInfo
        End Function

        ''' <summary>
        ''' BeginInit and EndInit do nothing in this stub. On AxHost, EndInit completes setting up
        ''' the hosted control, so code that relies on work done there gets none of it here.
        ''' </summary>
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        Protected Overrides Sub OnGotFocus(ByVal e As EventArgs)
            MyBase.OnGotFocus(e)
            m_Grid.Invalidate()
            m_Grid.Focus()
        End Sub

        Private Function ColumnAt(ByVal iGridColumn As Integer) As ReportColumn
            Return CType(m_Grid.Columns(iGridColumn).Tag, ReportColumn)
        End Function

        Private Function GridColumnOf(ByVal oColumn As ReportColumn) As Integer
            For Each oGridColumn As DataGridViewColumn In m_Grid.Columns
                If oGridColumn.Tag Is oColumn Then Return oGridColumn.Index
            Next
            Return -1
        End Function

        Private Function ItemAt(ByVal iRow As Integer, ByVal iGridColumn As Integer) As ReportRecordItem
            Dim oRecord As ReportRecord = Rows.Row(iRow).Record
            Dim iItem As Integer = ColumnAt(iGridColumn).ItemIndex
            If iItem >= oRecord.ItemsCount Then Return Nothing
            Return oRecord.Item(iItem)
        End Function

        ''' <summary>The ActiveX shift mask of the modifier keys: 1 Shift, 2 Ctrl, 4 Alt.</summary>
        Private Shared Function ShiftMask(ByVal Modifiers As Keys) As Short
            Return CShort(If((Modifiers And Keys.Shift) <> 0, 1, 0) Or If((Modifiers And Keys.Control) <> 0, 2, 0) Or If((Modifiers And Keys.Alt) <> 0, 4, 0))
        End Function

        Private Shared Function OleColor(ByVal Value As UInteger) As Color
            Return ColorTranslator.FromOle(CInt(Value And &HFFFFFFUI))
        End Function

        Private Sub ApplyPaintManager()
            With PaintManager
                Dim bHorizontal As Boolean = .HorizontalGridStyle <> XTPReportGridStyle.xtpReportGridNoLines
                Dim bVertical As Boolean = .VerticalGridStyle <> XTPReportGridStyle.xtpReportGridNoLines
                If bHorizontal And bVertical Then
                    m_Grid.CellBorderStyle = DataGridViewCellBorderStyle.Single
                ElseIf bHorizontal Then
                    m_Grid.CellBorderStyle = DataGridViewCellBorderStyle.SingleHorizontal
                ElseIf bVertical Then
                    m_Grid.CellBorderStyle = DataGridViewCellBorderStyle.SingleVertical
                Else
                    m_Grid.CellBorderStyle = DataGridViewCellBorderStyle.None
                End If
                m_Grid.GridColor = OleColor(.GridLineColor)
                m_Grid.BackgroundColor = OleColor(.BackColor)
                m_Grid.DefaultCellStyle.BackColor = OleColor(.BackColor)
                m_Grid.DefaultCellStyle.ForeColor = OleColor(.ForeColor)
                m_Grid.DefaultCellStyle.SelectionBackColor = OleColor(.HighlightBackColor)
                m_Grid.DefaultCellStyle.SelectionForeColor = OleColor(.HighlightForeColor)
                m_Grid.ColumnHeadersDefaultCellStyle.BackColor = OleColor(.CaptionBackColor)
                m_Grid.ColumnHeadersDefaultCellStyle.ForeColor = OleColor(.CaptionForeColor)
            End With
        End Sub

        Private Sub m_Grid_CellValueNeeded(ByVal sender As Object, ByVal e As DataGridViewCellValueEventArgs) Handles m_Grid.CellValueNeeded
            Dim oItem As ReportRecordItem = ItemAt(e.RowIndex, e.ColumnIndex)
            If oItem IsNot Nothing Then e.Value = oItem.Value
        End Sub

        Private Sub m_Grid_CellValuePushed(ByVal sender As Object, ByVal e As DataGridViewCellValueEventArgs) Handles m_Grid.CellValuePushed
            If m_Refused Then Exit Sub
            Dim oItem As ReportRecordItem = ItemAt(e.RowIndex, e.ColumnIndex)
            If oItem IsNot Nothing Then oItem.Value = e.Value
        End Sub

        Private Sub m_Grid_CellBeginEdit(ByVal sender As Object, ByVal e As DataGridViewCellCancelEventArgs) Handles m_Grid.CellBeginEdit
            Dim oItem As ReportRecordItem = ItemAt(e.RowIndex, e.ColumnIndex)
            If oItem Is Nothing OrElse Not oItem.Focusable Then e.Cancel = True
        End Sub

        ' A refused value is not pushed into the record.
        Private Sub m_Grid_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs) Handles m_Grid.CellValidating
            m_Refused = False
            If Not m_Grid.IsCurrentCellInEditMode Then Exit Sub
            Dim oItem As ReportRecordItem = ItemAt(e.RowIndex, e.ColumnIndex)
            If Object.Equals(CStr(oItem.Value), CStr(e.FormattedValue)) Then Exit Sub
            Dim oArgs As New _DReportControlEvents_ValueChangingEvent(Rows.Row(e.RowIndex), oItem, ColumnAt(e.ColumnIndex), e.FormattedValue)
            RaiseEvent ValueChanging(Me, oArgs)
            m_Refused = oArgs.cancel
            If oArgs.cancel Then m_Grid.CancelEdit()
        End Sub

        Private Sub m_Grid_CellEndEdit(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles m_Grid.CellEndEdit
            m_Refused = False
        End Sub

        Private Sub m_Grid_CellFormatting(ByVal sender As Object, ByVal e As DataGridViewCellFormattingEventArgs) Handles m_Grid.CellFormatting
            If e.RowIndex < 0 Or e.RowIndex >= Rows.Count Then Exit Sub
            Dim oItem As ReportRecordItem = ItemAt(e.RowIndex, e.ColumnIndex)
            If oItem Is Nothing Then Exit Sub
            Dim oMetrics As New ReportRecordItemMetrics With {.BackColor = PaintManager.BackColor, .ForeColor = PaintManager.ForeColor}
            If oItem.BackColor <> ReportRecordItem.DefaultColor Then oMetrics.BackColor = oItem.BackColor
            If oItem.ForeColor <> ReportRecordItem.DefaultColor Then oMetrics.ForeColor = oItem.ForeColor
            If m_CustomDraw Then RaiseEvent BeforeDrawRow(Me, New _DReportControlEvents_BeforeDrawRowEvent(Rows.Row(e.RowIndex), oItem, oMetrics))
            e.CellStyle.BackColor = OleColor(oMetrics.BackColor)
            e.CellStyle.ForeColor = OleColor(oMetrics.ForeColor)
        End Sub

        Private Sub m_Grid_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles m_Grid.KeyDown
            RaiseEvent KeyDownEvent(Me, New _DReportControlEvents_KeyDownEvent(CShort(e.KeyCode), ShiftMask(e.Modifiers)))
            ' Enter is the caller's to handle, as in the ActiveX; the grid does not move down on it.
            If e.KeyCode = Keys.Return Then e.Handled = True
        End Sub

        Private Sub m_Grid_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles m_Grid.MouseDown
            Dim iButton As Short
            Select Case e.Button
                Case MouseButtons.Left : iButton = 1
                Case MouseButtons.Right : iButton = 2
                Case MouseButtons.Middle : iButton = 4
            End Select
            RaiseEvent MouseDownEvent(Me, New _DReportControlEvents_MouseDownEvent(iButton, ShiftMask(ModifierKeys), e.X, e.Y))
        End Sub

        Private Sub m_Grid_CurrentCellChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_Grid.CurrentCellChanged
            If Not m_Populating Then RaiseEvent SelectionChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>A column dragged to a new place: the column order follows the grid.</summary>
        Private Sub m_Grid_ColumnDisplayIndexChanged(ByVal sender As Object, ByVal e As DataGridViewColumnEventArgs) Handles m_Grid.ColumnDisplayIndexChanged
            If m_Populating Then Exit Sub
            Dim lOrder As New List(Of DataGridViewColumn)(m_Grid.Columns.Cast(Of DataGridViewColumn))
            lOrder.Sort(Function(a, b) a.DisplayIndex.CompareTo(b.DisplayIndex))
            Dim lHidden As List(Of ReportColumn) = m_Columns.List.FindAll(Function(c) Not c.Visible)
            m_Columns.List.Clear()
            For Each oGridColumn As DataGridViewColumn In lOrder
                m_Columns.List.Add(CType(oGridColumn.Tag, ReportColumn))
            Next
            m_Columns.List.AddRange(lHidden)
            RaiseEvent ColumnOrderChanged(Me, EventArgs.Empty)
        End Sub

        ''' <summary>A column moved by the caller: the grid shows the new order once the current
        ''' grid event is over.</summary>
        Private Sub m_Columns_OrderChanged() Handles m_Columns.OrderChanged
            If Not IsHandleCreated Then Exit Sub
            BeginInvoke(New MethodInvoker(Sub()
                                              m_Populating = True
                                              For Each oGridColumn As DataGridViewColumn In m_Grid.Columns
                                                  oGridColumn.DisplayIndex = Math.Min(CType(oGridColumn.Tag, ReportColumn).Index, m_Grid.ColumnCount - 1)
                                              Next
                                              m_Populating = False
                                          End Sub))
        End Sub
    End Class

End Namespace

Namespace XtremeReportControl
    Public Class ReportNavigator
        Private ReadOnly m_Grid As DataGridView

        Friend Sub New(ByVal Grid As DataGridView)
            m_Grid = Grid
        End Sub

        ''' <summary>Focuses the same column one row down; on the last row nothing moves.</summary>
        Public Sub MoveDown(ByVal SelectBlock As Boolean, ByVal IgnoreSelection As Boolean)
            If m_Grid.CurrentCell Is Nothing Then Exit Sub
            If m_Grid.CurrentCell.RowIndex + 1 >= m_Grid.RowCount Then Exit Sub
            m_Grid.CurrentCell = m_Grid(m_Grid.CurrentCell.ColumnIndex, m_Grid.CurrentCell.RowIndex + 1)
        End Sub
    End Class
End Namespace
