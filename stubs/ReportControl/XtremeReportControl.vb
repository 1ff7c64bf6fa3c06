' Stand-in for Codejock's ReportControl type library (XtremeReportControl): the records, rows,
' columns and settings that SYTEBEX calls, kept in memory for the AxReportControl stand-in.

Namespace XtremeReportControl

    Public Enum XTPReportGridStyle
        xtpReportGridNoLines = 0
        xtpReportGridSolid = 2
    End Enum

    Public Enum XTPReportColumnStyle
        xtpColumnOffice2003 = 2
    End Enum

    Public Enum XTPReportCustomDraw
        xtpCustomBeforeDrawRow = 1
    End Enum

    Public Enum XTPColumnAlignment
        xtpAlignmentCenter = 2
    End Enum

    Public Enum XTPReportHitTestInfoCode
        xtpHitTestReportArea = 3
    End Enum

    ''' <summary>Keeps the licence text it is given; it checks nothing.</summary>
    Public Class ReportControlGlobalSettingsClass
        Public Property License As String
    End Class

    Public Class ReportRecordItem
        ''' <summary>A colour left at this value is taken from the paint manager.</summary>
        Public Const DefaultColor As UInteger = UInteger.MaxValue

        Public Property Value As Object
        Public Property Focusable As Boolean = True
        Public Property BackColor As UInteger = DefaultColor
        Public Property ForeColor As UInteger = DefaultColor
        Public Property Index As Integer
    End Class

    Public Class ReportRecord
        Private ReadOnly m_Items As New List(Of ReportRecordItem)

        Public Function AddItem(ByVal Value As Object) As ReportRecordItem
            Dim oItem As New ReportRecordItem With {.Value = Value, .Index = m_Items.Count}
            m_Items.Add(oItem)
            Return oItem
        End Function

        Public ReadOnly Property Item(ByVal Index As Integer) As ReportRecordItem
            Get
                Return m_Items(Index)
            End Get
        End Property

        Friend ReadOnly Property ItemsCount As Integer
            Get
                Return m_Items.Count
            End Get
        End Property
    End Class

    Public Class ReportRecords
        Private ReadOnly m_Records As New List(Of ReportRecord)

        Public Function Add() As ReportRecord
            Dim oRecord As New ReportRecord
            m_Records.Add(oRecord)
            Return oRecord
        End Function

        Public ReadOnly Property Count As Integer
            Get
                Return m_Records.Count
            End Get
        End Property

        Public Function Record(ByVal Index As Integer) As ReportRecord
            Return m_Records(Index)
        End Function
    End Class

    Public Class ReportRow
        Public Property Index As Integer
        Public Property GroupRow As Boolean
        Public Property Record As ReportRecord
    End Class

    Public Class ReportRows
        Implements IEnumerable

        Friend ReadOnly List As New List(Of ReportRow)

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        ''' <summary>Nothing past either end.</summary>
        Public Function Row(ByVal Index As Integer) As ReportRow
            If Index < 0 Or Index >= List.Count Then Return Nothing
            Return List(Index)
        End Function

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    Public Class ReportColumn
        Friend Owner As ReportColumns
        Public Property ItemIndex As Integer
        Public Property Caption As String
        Public Property Width As Integer
        Public Property Alignment As XTPColumnAlignment
        Public Property HeaderAlignment As XTPColumnAlignment
        Public Property Editable As Boolean = True
        Public Property Resizable As Boolean = True
        Public Property AutoSize As Boolean
        Public Property Visible As Boolean = True

        ''' <summary>The column's place in the column order.</summary>
        Public ReadOnly Property Index As Integer
            Get
                Return Owner.List.IndexOf(Me)
            End Get
        End Property

        Public Sub Move(ByVal NewIndex As Integer)
            Owner.List.Remove(Me)
            Owner.List.Insert(NewIndex, Me)
            Owner.RaiseOrderChanged()
        End Sub
    End Class

    Public Class ReportColumns
        Friend ReadOnly List As New List(Of ReportColumn)
        Friend Event OrderChanged()

        Friend Sub RaiseOrderChanged()
            RaiseEvent OrderChanged()
        End Sub

        Public Function Add(ByVal ItemIndex As Integer, ByVal Caption As String, ByVal Width As Integer, ByVal AutoSize As Boolean) As ReportColumn
            Dim oColumn As New ReportColumn With {.Owner = Me, .ItemIndex = ItemIndex, .Caption = Caption, .Width = Width, .AutoSize = AutoSize}
            List.Add(oColumn)
            Return oColumn
        End Function

        ''' <summary>The column that shows the given item index, or Nothing.</summary>
        Public Function Find(ByVal ItemIndex As Integer) As ReportColumn
            Return List.Find(Function(c) c.ItemIndex = ItemIndex)
        End Function
    End Class

    Public Class ReportGroupsOrder
        ''' <summary>
        ''' Always 0 in this stub, as if no column were grouped, whereas in Codejock's ReportControl
        ''' the count follows the columns placed in the group order.
        ''' </summary>
        Public ReadOnly Property Count As Integer
            Get
                Return 0
            End Get
        End Property
    End Class

    Public Class ReportHitTestInfo
        Public Property Row As ReportRow
        Public Property Ht As XTPReportHitTestInfoCode
    End Class

    ''' <summary>Colours are OLE values (&amp;H00BBGGRR).</summary>
    Public Class ReportPaintManager
        Public Property HorizontalGridStyle As XTPReportGridStyle = XTPReportGridStyle.xtpReportGridSolid
        Public Property VerticalGridStyle As XTPReportGridStyle = XTPReportGridStyle.xtpReportGridSolid
        Public Property FixedRowHeight As Boolean
        Public Property NoFieldsAvailableText As String
        Public Property NoGroupByText As String
        Public Property NoItemsText As String
        Public Property SortByText As String
        Public Property HideSelection As Boolean
        Public Property UseColumnTextAlignment As Boolean
        Public Property UseEditTextAlignment As Boolean
        Public Property BackColor As UInteger = &HFFFFFFUI
        Public Property ForeColor As UInteger
        Public Property GridLineColor As UInteger = &HC0C0C0UI
        Public Property HighlightBackColor As UInteger = &HC56A31UI
        Public Property HighlightForeColor As UInteger = &HFFFFFFUI
        Public Property ColumnStyle As XTPReportColumnStyle
        Public Property CaptionForeColor As UInteger
        Public Property CaptionBackColor As UInteger = &HE0E0E0UI
        Public Property CaptionBackGradientColorLight As UInteger
        Public Property CaptionBackGradientColorDark As UInteger
        Public Property ColumnHotGradientColorLight As UInteger
        Public Property ColumnHotGradientColorDark As UInteger
        Public Property ColumnPushedGradientColorLight As UInteger
        Public Property ColumnPushedGradientColorDark As UInteger
        Public Property GroupBoxBackColor As UInteger
        Public Property GroupForeColor As UInteger
        Public Property GroupRowTextBold As Boolean
        Public Property ShadeGroupHeadings As Boolean
        Public Property GroupShadeBackColor As UInteger
        Public Property GroupShadeForeColor As UInteger
        Public Property GroupShadeBorderColor As UInteger
        Public Property ShadeSortColumn As Boolean
        Public Property ShadeSortColor As UInteger
    End Class

    Public Class ReportRecordItemMetrics
        Public Property BackColor As UInteger
        Public Property ForeColor As UInteger
    End Class

End Namespace
