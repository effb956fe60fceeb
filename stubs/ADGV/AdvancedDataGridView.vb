' Stand-in for the AdvancedDataGridView library (ADGV; the program names its types Zuby.ADGV.*), written from the
' program's own calls because the package registry here does not serve it. A DataGridView that keeps a
' FilterString and a SortString and raises FilterStringChanged / SortStringChanged for the program to act on:
' a click on a sortable column header sets SortString ("[Column] ASC" / "[Column] DESC") and raises
' SortStringChanged, then the grid sorts its bound list as any DataGridView does; TriggerFilterStringChanged raises FilterStringChanged.
' There are no header filter menus. FindCell searches the cells' shown text. The search toolbar raises Search
' with the typed text, the chosen column and the options.
Imports System.ComponentModel
Imports System.Drawing
Imports System.Windows.Forms

Namespace Zuby.ADGV

    Public Class AdvancedDataGridView
        Inherits DataGridView

        ''' <summary>Arguments of FilterStringChanged: the filter string.</summary>
        Public Class FilterEventArgs
            Inherits EventArgs
            Public Property FilterString As String
        End Class

        ''' <summary>Arguments of SortStringChanged: the sort string.</summary>
        Public Class SortEventArgs
            Inherits EventArgs
            Public Property SortString As String
        End Class

        Public Event FilterStringChanged(sender As Object, e As FilterEventArgs)
        Public Event SortStringChanged(sender As Object, e As SortEventArgs)

        Private ReadOnly sortDisabled As New HashSet(Of DataGridViewColumn)
        Private filterStringValue As String = String.Empty
        Private sortStringValue As String = String.Empty

        ''' <summary>Whether header clicks sort (and raise SortStringChanged).</summary>
        <DefaultValue(True)>
        Public Property FilterAndSortEnabled As Boolean = True

        Public ReadOnly Property FilterString As String
            Get
                Return filterStringValue
            End Get
        End Property

        Public ReadOnly Property SortString As String
            Get
                Return sortStringValue
            End Get
        End Property

        Public Sub SetSortEnabled(column As DataGridViewColumn, enabled As Boolean)
            If column Is Nothing Then Return
            If enabled Then
                sortDisabled.Remove(column)
                column.SortMode = DataGridViewColumnSortMode.Automatic
            Else
                sortDisabled.Add(column)
                column.SortMode = DataGridViewColumnSortMode.NotSortable
            End If
        End Sub

        ''' <summary>Accepted and ignored: the stand-in has no filter checklists.</summary>
        Public Sub SetFilterChecklistEnabled(column As DataGridViewColumn, enabled As Boolean)
        End Sub

        ''' <summary>Raises FilterStringChanged with the current FilterString.</summary>
        Public Sub TriggerFilterStringChanged()
            RaiseEvent FilterStringChanged(Me, New FilterEventArgs With {.FilterString = filterStringValue})
        End Sub

        Protected Overrides Sub OnColumnHeaderMouseClick(e As DataGridViewCellMouseEventArgs)
            If FilterAndSortEnabled AndAlso e.Button = MouseButtons.Left AndAlso e.ColumnIndex >= 0 Then
                Dim col = Columns(e.ColumnIndex)
                If Not sortDisabled.Contains(col) AndAlso col.SortMode <> DataGridViewColumnSortMode.NotSortable Then
                    Dim name As String = If(String.IsNullOrEmpty(col.DataPropertyName), col.Name, col.DataPropertyName)
                    Dim ascending As Boolean = Not sortStringValue.Equals("[" & name & "] ASC", StringComparison.Ordinal)
                    sortStringValue = "[" & name & "] " & If(ascending, "ASC", "DESC")
                    RaiseEvent SortStringChanged(Me, New SortEventArgs With {.SortString = sortStringValue})
                End If
            End If
            MyBase.OnColumnHeaderMouseClick(e)
        End Sub

        ''' <summary>
        ''' The first cell at or after (rowIndex, columnIndex), row by row, whose shown text matches value: the whole
        ''' text when wholeWord, else a part of it. Only the column named columnName when it is given. Nothing when
        ''' none matches.
        ''' </summary>
        Public Function FindCell(value As String, columnName As String, rowIndex As Integer, columnIndex As Integer, wholeWord As Boolean, caseSensitive As Boolean) As DataGridViewCell
            If String.IsNullOrEmpty(value) Then Return Nothing
            Dim cmp = If(caseSensitive, StringComparison.CurrentCulture, StringComparison.CurrentCultureIgnoreCase)
            If rowIndex < 0 Then rowIndex = 0
            If columnIndex < 0 Then columnIndex = 0
            For r As Integer = rowIndex To RowCount - 1
                If Rows(r).IsNewRow Then Continue For
                For c As Integer = If(r = rowIndex, columnIndex, 0) To ColumnCount - 1
                    Dim col = Columns(c)
                    If Not col.Visible Then Continue For
                    If columnName IsNot Nothing AndAlso Not String.Equals(col.Name, columnName, StringComparison.OrdinalIgnoreCase) Then Continue For
                    Dim cell = Rows(r).Cells(c)
                    Dim text As String = If(cell.FormattedValue Is Nothing, String.Empty, cell.FormattedValue.ToString())
                    Dim hit As Boolean = If(wholeWord, String.Equals(text, value, cmp), text.IndexOf(value, cmp) >= 0)
                    If hit Then Return cell
                Next
            Next
            Return Nothing
        End Function
    End Class

    ''' <summary>Arguments of AdvancedDataGridViewSearchToolBar.Search.</summary>
    Public Class AdvancedDataGridViewSearchToolBarSearchEventArgs
        Inherits EventArgs

        Public Sub New(valueToSearch As String, columnToSearch As DataGridViewColumn, caseSensitive As Boolean, wholeWord As Boolean, fromBegin As Boolean)
            Me.ValueToSearch = valueToSearch
            Me.ColumnToSearch = columnToSearch
            Me.CaseSensitive = caseSensitive
            Me.WholeWord = wholeWord
            Me.FromBegin = fromBegin
        End Sub

        Public ReadOnly Property ValueToSearch As String
        ''' <summary>Nothing: all columns.</summary>
        Public ReadOnly Property ColumnToSearch As DataGridViewColumn
        Public ReadOnly Property CaseSensitive As Boolean
        Public ReadOnly Property WholeWord As Boolean
        Public ReadOnly Property FromBegin As Boolean
    End Class

    ''' <summary>A search bar: column choice, text box, case / whole-word / from-start options and a Search button.</summary>
    Public Class AdvancedDataGridViewSearchToolBar
        Inherits ToolStrip

        Public Event Search(sender As Object, e As AdvancedDataGridViewSearchToolBarSearchEventArgs)

        Private ReadOnly columnBox As New ToolStripComboBox() With {.DropDownStyle = ComboBoxStyle.DropDownList}
        Private ReadOnly searchBox As New ToolStripTextBox()
        Private ReadOnly caseButton As New ToolStripButton("Aa") With {.CheckOnClick = True, .ToolTipText = "Case sensitive"}
        Private ReadOnly wholeButton As New ToolStripButton("Whole") With {.CheckOnClick = True, .ToolTipText = "Whole word"}
        Private ReadOnly fromBeginButton As New ToolStripButton("From start") With {.CheckOnClick = True, .ToolTipText = "Search from the first cell"}
        Private ReadOnly searchButton As New ToolStripButton("Search")
        Private ReadOnly columnList As New List(Of DataGridViewColumn)

        Public Sub New()
            MyBase.New(New ToolStripItem() {})
            columnBox.Items.Add("(All columns)")
            columnBox.SelectedIndex = 0
            Items.AddRange(New ToolStripItem() {columnBox, searchBox, caseButton, wholeButton, fromBeginButton, searchButton})
            AddHandler searchButton.Click, Sub(s, e) RaiseSearch()
            AddHandler searchBox.KeyDown, AddressOf SearchBox_KeyDown
        End Sub

        ''' <summary>Offers the visible columns to search in.</summary>
        Public Sub SetColumns(columns As DataGridViewColumnCollection)
            columnList.Clear()
            columnBox.Items.Clear()
            columnBox.Items.Add("(All columns)")
            If columns IsNot Nothing Then
                For Each c As DataGridViewColumn In columns
                    If c.Visible Then
                        columnList.Add(c)
                        columnBox.Items.Add(c.HeaderText)
                    End If
                Next
            End If
            columnBox.SelectedIndex = 0
        End Sub

        Private Sub SearchBox_KeyDown(sender As Object, e As KeyEventArgs)
            If e.KeyCode = Keys.Enter Then
                e.SuppressKeyPress = True
                RaiseSearch()
            End If
        End Sub

        Private Sub RaiseSearch()
            If String.IsNullOrEmpty(searchBox.Text) Then Return
            Dim col As DataGridViewColumn = If(columnBox.SelectedIndex > 0, columnList(columnBox.SelectedIndex - 1), Nothing)
            RaiseEvent Search(Me, New AdvancedDataGridViewSearchToolBarSearchEventArgs(searchBox.Text, col, caseButton.Checked, wholeButton.Checked, fromBeginButton.Checked))
        End Sub
    End Class

End Namespace
