' Stand-in for the FarPoint Spread ActiveX wrapper (AxFPUSpreadADO): the grid control AxfpSpread, on a DataGridView, and its event classes.
Imports System.ComponentModel
Imports FPUSpreadADO

Namespace AxFPUSpreadADO

    Public Class _DSpreadEvents_ComboSelChangeEvent
        Public col As Integer
        Public row As Integer
        Public Sub New(ByVal col As Integer, ByVal row As Integer)
            Me.col = col
            Me.row = row
        End Sub
    End Class

    Public Class _DSpreadEvents_BeforeUserSortEvent
        Public col As Integer
        Public Sub New(ByVal col As Integer)
            Me.col = col
        End Sub
    End Class

    Public Class _DSpreadEvents_KeyUpEvent
        Public keyCode As Short
        Public shift As Short
        Public Sub New(ByVal keyCode As Short, ByVal shift As Short)
            Me.keyCode = keyCode
            Me.shift = shift
        End Sub
    End Class

    Public Class _DSpreadEvents_KeyPressEvent
        Public keyAscii As Short
        Public Sub New(ByVal keyAscii As Short)
            Me.keyAscii = keyAscii
        End Sub
    End Class

    Public Class _DSpreadEvents_TextTipFetchEvent
        Public col As Integer
        Public row As Integer
        Public multiLine As Short
        Public tipWidth As Integer
        Public tipText As String
        Public showTip As Boolean
        Public Sub New(ByVal col As Integer, ByVal row As Integer, ByVal multiLine As Short, ByVal tipWidth As Integer, ByVal tipText As String, ByVal showTip As Boolean)
            Me.col = col
            Me.row = row
            Me.multiLine = multiLine
            Me.tipWidth = tipWidth
            Me.tipText = tipText
            Me.showTip = showTip
        End Sub
    End Class

    Public Delegate Sub _DSpreadEvents_ComboSelChangeEventHandler(ByVal sender As Object, ByVal e As _DSpreadEvents_ComboSelChangeEvent)
    Public Delegate Sub _DSpreadEvents_BeforeUserSortEventHandler(ByVal sender As Object, ByVal e As _DSpreadEvents_BeforeUserSortEvent)
    Public Delegate Sub _DSpreadEvents_KeyUpEventHandler(ByVal sender As Object, ByVal e As _DSpreadEvents_KeyUpEvent)
    Public Delegate Sub _DSpreadEvents_KeyPressEventHandler(ByVal sender As Object, ByVal e As _DSpreadEvents_KeyPressEvent)
    Public Delegate Sub _DSpreadEvents_TextTipFetchEventHandler(ByVal sender As Object, ByVal e As _DSpreadEvents_TextTipFetchEvent)

    ''' <summary>
    ''' The DataGridView of the grid. ForgetHover drops the cell under the mouse before cells are
    ''' replaced or removed, as the grid would otherwise look that cell up again on the next mouse move.
    ''' </summary>
    Friend Class SpreadView
        Inherits DataGridView

        Friend Sub ForgetHover()
            OnMouseLeave(EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>
    ''' Holds the DataGridView and set_ColWidth, the accessor form of ColWidth that wrappers of
    ''' ActiveX controls expose. It sits in a base class because the ColWidth property of AxfpSpread
    ''' declares a member of that name itself.
    ''' </summary>
    Public Class AxfpSpreadBase
        Inherits UserControl

        Friend WithEvents grd As New SpreadView

        ''' <summary>
        ''' The callers size columns from the grid's pixel Width: a width wider than the grid itself
        ''' can only be in twips (15 to a pixel), a smaller one is taken as pixels.
        ''' </summary>
        Public Sub set_ColWidth(ByVal col As Integer, ByVal width As Double)
            If col < 1 Or col > grd.ColumnCount Then Exit Sub
            If width > Me.Width Then width = width / 15
            grd.Columns(col - 1).Width = Math.Max(CInt(width), 5)
        End Sub
    End Class

    ''' <summary>
    ''' A Spread grid: cells are 1-based, row 0 is the column header. Cell settings (Lock, BackColor,
    ''' TypeHAlign, CellType, TypeComboBoxList, CellNote) reach the cell Col,Row, or the block
    ''' Col,Row to Col2,Row2 while BlockMode is True; -1 stands for every column or every row, so
    ''' until Col and Row are set a setting reaches the whole sheet. A new grid has 4 columns and 500
    ''' rows.
    ''' </summary>
    Public Class AxfpSpread
        Inherits AxfpSpreadBase
        Implements ISupportInitialize

        Public Event ComboSelChange As _DSpreadEvents_ComboSelChangeEventHandler
        Public Event BeforeUserSort As _DSpreadEvents_BeforeUserSortEventHandler
        Public Event KeyUpEvent As _DSpreadEvents_KeyUpEventHandler
        Public Event KeyPressEvent As _DSpreadEvents_KeyPressEventHandler
        Public Event TextTipFetch As _DSpreadEvents_TextTipFetchEventHandler

        Public Property Col As Integer = -1
        Public Property Row As Integer = -1
        Public Property Col2 As Integer = -1
        Public Property Row2 As Integer = -1
        Public Property BlockMode As Boolean
        Public Property DataSource As Object
        Public Property UnitType As UnitTypeConstants = UnitTypeConstants.UnitTypeNormal
        Public Property UserColAction As Integer
        Public Property OperationMode As Integer
        Public Property CellNoteIndicator As Integer
        Public Property TextTip As Integer

        Private intMaxRows As Integer = 500
        Private intBackColorStyle As BackColorStyleConstants = BackColorStyleConstants.BackColorStyleUnderGrid
        Private blnFetchCellNote As Boolean
        Private objKeyPress As _DSpreadEvents_KeyPressEvent
        Private tipCell As New ToolTip

        ' What one cell holds, so that Sort can move cells and a cell can change its type.
        Private Class CellCopy
            Public blnCombo As Boolean
            Public objItems As Object() = New Object() {}
            Public objValue As Object
            Public objStyle As DataGridViewCellStyle
            Public objNote As Object
            Public blnLocked As Boolean
        End Class

        Public Sub New()
            grd.Dock = DockStyle.Fill
            grd.AllowUserToAddRows = False
            grd.AllowUserToDeleteRows = False
            grd.AllowUserToResizeRows = False
            grd.RowHeadersWidth = 50
            grd.ShowCellToolTips = False
            grd.BackgroundColor = SystemColors.Window
            Controls.Add(grd)
            MaxCols = 4
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>
        ''' The settings live in this control's properties; a saved ActiveX state is accepted and not
        ''' read (the resources hold none).
        ''' </summary>
        Public Property OcxState() As AxHost.State
            Get
                Return Nothing
            End Get
            Set(ByVal value As AxHost.State)
            End Set
        End Property

        Public Property MaxRows() As Integer
            Get
                Return intMaxRows
            End Get
            Set(ByVal value As Integer)
                intMaxRows = Math.Max(value, 0)
                FitRows()
            End Set
        End Property

        Public Property MaxCols() As Integer
            Get
                Return grd.ColumnCount
            End Get
            Set(ByVal value As Integer)
                grd.EndEdit()
                grd.ForgetHover()
                Do While grd.ColumnCount > Math.Max(value, 0)
                    grd.Columns.RemoveAt(grd.ColumnCount - 1)
                Loop
                Do While grd.ColumnCount < value
                    Dim objColumn As New DataGridViewColumn(New DataGridViewTextBoxCell)
                    objColumn.HeaderText = ColumnLetters(grd.ColumnCount + 1)
                    objColumn.SortMode = DataGridViewColumnSortMode.NotSortable
                    grd.Columns.Add(objColumn)
                Loop
                FitRows()
            End Set
        End Property

        ' The last row that holds text in any column.
        Public ReadOnly Property DataRowCnt() As Integer
            Get
                Dim intRow As Integer
                For intRow = grd.RowCount To 1 Step -1
                    For Each objCell As DataGridViewCell In grd.Rows(intRow - 1).Cells
                        If CStr(objCell.Value) <> "" Then Return intRow
                    Next
                Next
                Return 0
            End Get
        End Property

        Public ReadOnly Property SelBlockRow() As Integer
            Get
                Return SelectedRow(True)
            End Get
        End Property

        Public ReadOnly Property SelBlockRow2() As Integer
            Get
                Return SelectedRow(False)
            End Get
        End Property

        Public WriteOnly Property Lock() As Boolean
            Set(ByVal value As Boolean)
                For Each objCell As DataGridViewCell In TargetCells()
                    objCell.ReadOnly = value
                Next
            End Set
        End Property

        Public Shadows WriteOnly Property BackColor() As Color
            Set(ByVal value As Color)
                For Each objCell As DataGridViewCell In TargetCells()
                    objCell.Style.BackColor = value
                Next
                For Each objColumn As DataGridViewColumn In TargetColumns()
                    objColumn.DefaultCellStyle.BackColor = value
                Next
            End Set
        End Property

        ''' <summary>
        ''' Over-grid styles let the colour hide grid lines; the grid shows the lines that the style
        ''' leaves visible.
        ''' </summary>
        Public Property BackColorStyle() As BackColorStyleConstants
            Get
                Return intBackColorStyle
            End Get
            Set(ByVal value As BackColorStyleConstants)
                intBackColorStyle = value
                Select Case value
                    Case BackColorStyleConstants.BackColorStyleOverGrid
                        grd.CellBorderStyle = DataGridViewCellBorderStyle.None
                    Case BackColorStyleConstants.BackColorStyleOverHorzGridOnly
                        grd.CellBorderStyle = DataGridViewCellBorderStyle.SingleVertical
                    Case BackColorStyleConstants.BackColorStyleOverVertGridOnly
                        grd.CellBorderStyle = DataGridViewCellBorderStyle.SingleHorizontal
                    Case Else
                        grd.CellBorderStyle = DataGridViewCellBorderStyle.Single
                End Select
            End Set
        End Property

        Public WriteOnly Property TypeHAlign() As TypeHAlignConstants
            Set(ByVal value As TypeHAlignConstants)
                Dim intAlign As DataGridViewContentAlignment = DataGridViewContentAlignment.MiddleLeft
                If value = TypeHAlignConstants.TypeHAlignCenter Then intAlign = DataGridViewContentAlignment.MiddleCenter
                If value = TypeHAlignConstants.TypeHAlignRight Then intAlign = DataGridViewContentAlignment.MiddleRight
                For Each objCell As DataGridViewCell In TargetCells()
                    objCell.Style.Alignment = intAlign
                Next
                For Each objColumn As DataGridViewColumn In TargetColumns()
                    objColumn.DefaultCellStyle.Alignment = intAlign
                Next
            End Set
        End Property

        Public WriteOnly Property CellType() As CellTypeConstants
            Set(ByVal value As CellTypeConstants)
                Dim blnCombo As Boolean = (value = CellTypeConstants.CellTypeComboBox)
                For Each objCell As DataGridViewCell In TargetCells()
                    SetKind(objCell, blnCombo)
                Next
                For Each objColumn As DataGridViewColumn In TargetColumns()
                    If blnCombo Then objColumn.CellTemplate = New DataGridViewComboBoxCell Else objColumn.CellTemplate = New DataGridViewTextBoxCell
                Next
            End Set
        End Property

        ' The items of a combo cell, separated by tabs. Setting a list makes the cells combo cells.
        Public WriteOnly Property TypeComboBoxList() As String
            Set(ByVal value As String)
                Dim strItems As String() = New String() {}
                If value <> "" Then strItems = Split(value, vbTab)
                For Each objCell As DataGridViewCell In TargetCells()
                    Dim objCombo As DataGridViewComboBoxCell = SetKind(objCell, True)
                    Dim objValue As Object = objCombo.Value
                    objCombo.Items.Clear()
                    objCombo.Items.AddRange(strItems)
                    StoreText(objCombo, objValue)
                Next
                For Each objColumn As DataGridViewColumn In TargetColumns()
                    Dim objTemplate As New DataGridViewComboBoxCell
                    objTemplate.Items.AddRange(strItems)
                    objColumn.CellTemplate = objTemplate
                Next
            End Set
        End Property

        Public Property CellNote() As String
            Get
                Dim objCell As DataGridViewCell = CellAt(Col, Row)
                If objCell Is Nothing Then Return ""
                Return CStr(objCell.Tag)
            End Get
            Set(ByVal value As String)
                For Each objCell As DataGridViewCell In TargetCells()
                    objCell.Tag = value
                Next
            End Set
        End Property

        ' Whether the column Col is hidden.
        Public Property ColHidden() As Boolean
            Get
                If Col < 1 Or Col > grd.ColumnCount Then Return False
                Return Not grd.Columns(Col - 1).Visible
            End Get
            Set(ByVal value As Boolean)
                Dim intC1, intC2, intC As Integer
                Span(Col, Col, grd.ColumnCount, intC1, intC2)
                For intC = intC1 To intC2
                    grd.Columns(intC - 1).Visible = Not value
                Next
            End Set
        End Property

        ' See set_ColWidth for the units it is set in.
        Public Shadows WriteOnly Property ColWidth(ByVal col As Integer) As Double
            Set(ByVal value As Double)
                MyBase.set_ColWidth(col, value)
            End Set
        End Property

        Public Property FontName() As String
            Get
                Return grd.Font.Name
            End Get
            Set(ByVal value As String)
                grd.Font = New Font(value, grd.Font.Size)
            End Set
        End Property

        Public Property RowHeadersShow() As Boolean
            Get
                Return grd.RowHeadersVisible
            End Get
            Set(ByVal value As Boolean)
                grd.RowHeadersVisible = value
            End Set
        End Property

        ' True while TextTipFetch is raised for a cell that holds a note.
        Public Function IsFetchCellNote() As Boolean
            Return blnFetchCellNote
        End Function

        ' Row 0 reads the column header. True when the cell holds text.
        Public Function GetText(ByVal col As Integer, ByVal row As Integer, ByRef var As Object) As Boolean
            var = ""
            If col < 1 Or col > grd.ColumnCount Or row < 0 Or row > grd.RowCount Then Return False
            If row = 0 Then var = grd.Columns(col - 1).HeaderText Else var = CStr(grd.Rows(row - 1).Cells(col - 1).Value)
            Return CStr(var) <> ""
        End Function

        ' Row 0 sets the column header.
        Public Sub SetText(ByVal col As Integer, ByVal row As Integer, ByVal var As Object)
            If col < 1 Or col > grd.ColumnCount Or row < 0 Or row > grd.RowCount Then Exit Sub
            If row = 0 Then
                grd.Columns(col - 1).HeaderText = CStr(var)
            Else
                StoreText(grd.Rows(row - 1).Cells(col - 1), var)
            End If
        End Sub

        ''' <summary>
        ''' Writes a 2-D array (first index the row, second the column) from colLeft,rowTop, adding
        ''' rows as needed; columns past MaxCols are left out.
        ''' </summary>
        Public Sub SetArray(ByVal colLeft As Integer, ByVal rowTop As Integer, ByVal varArray As Object)
            Dim objArray As Array = varArray
            Dim intR, intC As Integer
            If objArray Is Nothing OrElse objArray.Rank <> 2 Then Exit Sub
            If rowTop + objArray.GetLength(0) - 1 > MaxRows Then MaxRows = rowTop + objArray.GetLength(0) - 1
            For intR = 0 To objArray.GetLength(0) - 1
                For intC = 0 To objArray.GetLength(1) - 1
                    If rowTop + intR >= 1 And colLeft + intC >= 1 And colLeft + intC <= grd.ColumnCount Then
                        StoreText(grd.Rows(rowTop + intR - 1).Cells(colLeft + intC - 1), objArray.GetValue(objArray.GetLowerBound(0) + intR, objArray.GetLowerBound(1) + intC))
                    End If
                Next
            Next
        End Sub

        ' Removes the rows and moves the rows below up; MaxRows stays, blank rows fill the end.
        Public Sub DeleteRows(ByVal row As Integer, ByVal count As Integer)
            Dim intI As Integer
            If row < 1 Or row > grd.RowCount Then Exit Sub
            grd.EndEdit()
            grd.ForgetHover()
            For intI = 1 To Math.Min(count, grd.RowCount - row + 1)
                grd.Rows.RemoveAt(row - 1)
            Next
            FitRows()
        End Sub

        ' Clears the text of the block; notes, colours, locks and cell types stay, as the forms clear
        ' with dataOnly True only.
        Public Sub ClearRange(ByVal col As Integer, ByVal row As Integer, ByVal col2 As Integer, ByVal row2 As Integer, ByVal dataOnly As Boolean)
            Dim intC1, intC2, intR1, intR2, intR, intC As Integer
            Span(col, col2, grd.ColumnCount, intC1, intC2)
            Span(row, row2, grd.RowCount, intR1, intR2)
            grd.EndEdit()
            For intR = intR1 To intR2
                For intC = intC1 To intC2
                    grd.Rows(intR - 1).Cells(intC - 1).Value = Nothing
                Next
            Next
        End Sub

        ''' <summary>
        ''' Sorts the rows of the block by the text in column sortKeys, ascending: the forms sort rows
        ''' with sortKeyOrder 1 only. Cells move with their notes, colours, locks and types.
        ''' </summary>
        Public Sub Sort(ByVal col As Integer, ByVal row As Integer, ByVal col2 As Integer, ByVal row2 As Integer, ByVal sortBy As SortByConstants, ByVal sortKeys As Object, ByVal sortKeyOrder As Object)
            Dim intC1, intC2, intR1, intR2, intR, intC, intKey As Integer
            Span(col, col2, grd.ColumnCount, intC1, intC2)
            Span(row, row2, grd.RowCount, intR1, intR2)
            intKey = CInt(sortKeys)
            If intC1 > intC2 Or intR1 > intR2 Or intKey < 1 Or intKey > grd.ColumnCount Then Exit Sub
            grd.EndEdit()

            Dim objCopies(intR2 - intR1, intC2 - intC1) As CellCopy
            Dim strKeys(intR2 - intR1) As String
            For intR = intR1 To intR2
                strKeys(intR - intR1) = CStr(grd.Rows(intR - 1).Cells(intKey - 1).Value)
                For intC = intC1 To intC2
                    objCopies(intR - intR1, intC - intC1) = TakeCopy(grd.Rows(intR - 1).Cells(intC - 1))
                Next
            Next
            Dim intOrder As Integer() = Enumerable.Range(0, intR2 - intR1 + 1).OrderBy(Function(intI) strKeys(intI), StringComparer.CurrentCultureIgnoreCase).ToArray()

            For intR = intR1 To intR2
                For intC = intC1 To intC2
                    PutCopy(intR, intC, objCopies(intOrder(intR - intR1), intC - intC1))
                Next
            Next
        End Sub

        ' A DataGridView holds no rows without columns, so the rows come back with the columns.
        Private Sub FitRows()
            grd.ForgetHover()
            If grd.ColumnCount > 0 Then grd.RowCount = intMaxRows
            For Each objRow As DataGridViewRow In grd.Rows
                objRow.HeaderCell.Value = CStr(objRow.Index + 1)
            Next
        End Sub

        Private Function ColumnLetters(ByVal intCol As Integer) As String
            ColumnLetters = ""
            Do While intCol > 0
                ColumnLetters = ChrW(AscW("A"c) + (intCol - 1) Mod 26) & ColumnLetters
                intCol = (intCol - 1) \ 26
            Loop
        End Function

        Private Function CellAt(ByVal intCol As Integer, ByVal intRow As Integer) As DataGridViewCell
            If intCol < 1 Or intCol > grd.ColumnCount Or intRow < 1 Or intRow > grd.RowCount Then Return Nothing
            Return grd.Rows(intRow - 1).Cells(intCol - 1)
        End Function

        ' Turns a pair of Spread indexes into a 1-based range within 1..intMax; -1 stands for all.
        Private Sub Span(ByVal intA As Integer, ByVal intB As Integer, ByVal intMax As Integer, ByRef intFrom As Integer, ByRef intTo As Integer)
            If intA = -1 Or intB = -1 Then
                intFrom = 1
                intTo = intMax
            Else
                intFrom = Math.Max(Math.Min(intA, intB), 1)
                intTo = Math.Min(Math.Max(intA, intB), intMax)
            End If
        End Sub

        ' The cells that a cell setting reaches.
        Private Function TargetCells() As List(Of DataGridViewCell)
            Dim lstCells As New List(Of DataGridViewCell)
            Dim intC1, intC2, intR1, intR2, intR, intC As Integer
            Span(Col, IIf(BlockMode, Col2, Col), grd.ColumnCount, intC1, intC2)
            Span(Row, IIf(BlockMode, Row2, Row), grd.RowCount, intR1, intR2)
            For intR = intR1 To intR2
                For intC = intC1 To intC2
                    lstCells.Add(grd.Rows(intR - 1).Cells(intC - 1))
                Next
            Next
            Return lstCells
        End Function

        ' The columns that a cell setting reaches whole, so that rows added later take it too.
        Private Function TargetColumns() As List(Of DataGridViewColumn)
            Dim lstColumns As New List(Of DataGridViewColumn)
            Dim intC1, intC2, intC As Integer
            If Row <> -1 And Not (BlockMode And Row2 = -1) Then Return lstColumns
            Span(Col, IIf(BlockMode, Col2, Col), grd.ColumnCount, intC1, intC2)
            For intC = intC1 To intC2
                lstColumns.Add(grd.Columns(intC - 1))
            Next
            Return lstColumns
        End Function

        ' Empty text is kept as no value. A combo cell gets the text into its list, as a
        ' DataGridView shows only listed values.
        Private Sub StoreText(ByVal objCell As DataGridViewCell, ByVal objValue As Object)
            Dim strText As String = CStr(objValue)
            Dim objCombo As DataGridViewComboBoxCell = TryCast(objCell, DataGridViewComboBoxCell)
            If objCombo IsNot Nothing AndAlso strText <> "" AndAlso Not objCombo.Items.Contains(strText) Then objCombo.Items.Add(strText)
            If strText = "" Then objCell.Value = Nothing Else objCell.Value = strText
        End Sub

        Private Function TakeCopy(ByVal objCell As DataGridViewCell) As CellCopy
            Dim objCopy As New CellCopy
            Dim objCombo As DataGridViewComboBoxCell = TryCast(objCell, DataGridViewComboBoxCell)
            If objCombo IsNot Nothing Then
                objCopy.blnCombo = True
                objCopy.objItems = objCombo.Items.Cast(Of Object).ToArray()
            End If
            objCopy.objValue = objCell.Value
            objCopy.objStyle = New DataGridViewCellStyle(objCell.Style)
            objCopy.objNote = objCell.Tag
            objCopy.blnLocked = objCell.ReadOnly
            Return objCopy
        End Function

        Private Function PutCopy(ByVal intRow As Integer, ByVal intCol As Integer, ByVal objCopy As CellCopy) As DataGridViewCell
            Dim objCell As DataGridViewCell
            If objCopy.blnCombo Then
                objCell = New DataGridViewComboBoxCell
                CType(objCell, DataGridViewComboBoxCell).Items.AddRange(objCopy.objItems)
            Else
                objCell = New DataGridViewTextBoxCell
            End If
            objCell.Style = objCopy.objStyle
            objCell.Tag = objCopy.objNote
            ReplaceCell(intRow, intCol, objCell)
            objCell.ReadOnly = objCopy.blnLocked
            StoreText(objCell, objCopy.objValue)
            Return objCell
        End Function

        ' Puts a cell in place of another, which also takes over its place as the current or a
        ' selected cell. The grid first lets go of the old cell, which it would otherwise look up again
        ' on the next mouse move or click. A cell collection that inserts on an indexed set (as Mono's
        ' does) instead of replacing keeps the old cell after the new one; it is taken out.
        Private Sub ReplaceCell(ByVal intRow As Integer, ByVal intCol As Integer, ByVal objCell As DataGridViewCell)
            Dim objCells As DataGridViewCellCollection = grd.Rows(intRow - 1).Cells
            Dim blnCurrent As Boolean = (grd.CurrentCell Is objCells(intCol - 1))
            Dim blnSelected As Boolean = objCells(intCol - 1).Selected
            grd.ForgetHover()
            If blnCurrent Then grd.CurrentCell = Nothing
            objCells(intCol - 1).Selected = False
            objCells(intCol - 1) = objCell
            If objCells.Count > grd.ColumnCount Then objCells.RemoveAt(intCol)
            If blnCurrent Then grd.CurrentCell = objCell
            objCell.Selected = blnSelected
        End Sub

        ' Makes a cell a combo cell or an edit cell, keeping its text, note, colours and lock.
        Private Function SetKind(ByVal objCell As DataGridViewCell, ByVal blnCombo As Boolean) As DataGridViewCell
            If (TypeOf objCell Is DataGridViewComboBoxCell) = blnCombo Then Return objCell
            Dim objCopy As CellCopy = TakeCopy(objCell)
            objCopy.blnCombo = blnCombo
            objCopy.objItems = New Object() {}
            Return PutCopy(objCell.RowIndex + 1, objCell.ColumnIndex + 1, objCopy)
        End Function

        ' The first or last row of the selected cells, else of the current cell; -1 with neither.
        Private Function SelectedRow(ByVal blnFirst As Boolean) As Integer
            Dim intRow As Integer = -1
            For Each objCell As DataGridViewCell In grd.SelectedCells
                If intRow = -1 OrElse (blnFirst And objCell.RowIndex + 1 < intRow) OrElse (Not blnFirst And objCell.RowIndex + 1 > intRow) Then intRow = objCell.RowIndex + 1
            Next
            If intRow = -1 And grd.CurrentCell IsNot Nothing Then intRow = grd.CurrentCell.RowIndex + 1
            Return intRow
        End Function

        ' UserColAction 1 sorts the rows by the clicked column.
        Private Sub grd_ColumnHeaderMouseClick(ByVal sender As Object, ByVal e As DataGridViewCellMouseEventArgs) Handles grd.ColumnHeaderMouseClick
            RaiseEvent BeforeUserSort(Me, New _DSpreadEvents_BeforeUserSortEvent(e.ColumnIndex + 1))
            If UserColAction = 1 Then Sort(1, 1, MaxCols, DataRowCnt, SortByConstants.SortByRow, e.ColumnIndex + 1, 1)
        End Sub

        ' shift: 1 Shift, 2 Ctrl, 4 Alt.
        Private Sub grd_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs) Handles grd.KeyUp
            RaiseEvent KeyUpEvent(Me, New _DSpreadEvents_KeyUpEvent(CShort(e.KeyCode), CShort(CInt(e.Modifiers) >> 16)))
        End Sub

        ' A click into the grid takes the keyboard focus.
        Private Sub grd_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles grd.MouseDown
            If Not grd.ContainsFocus Then grd.Focus()
        End Sub

        Private Sub grd_KeyDown(ByVal sender As Object, ByVal e As KeyEventArgs) Handles grd.KeyDown
            objKeyPress = Nothing
        End Sub

        ' keyAscii set to 0 swallows the key; another code replaces it. A key that starts a cell edit
        ' reaches both the grid and the cell editor, and is raised once.
        Private Sub grd_KeyPress(ByVal sender As Object, ByVal e As KeyPressEventArgs) Handles grd.KeyPress
            If objKeyPress Is Nothing Then
                objKeyPress = New _DSpreadEvents_KeyPressEvent(CShort(AscW(e.KeyChar)))
                RaiseEvent KeyPressEvent(Me, objKeyPress)
            End If
            If objKeyPress.keyAscii = 0 Then e.Handled = True Else e.KeyChar = ChrW(objKeyPress.keyAscii)
        End Sub

        ' Keys typed into a cell editor go through KeyPressEvent too; a pick in a combo cell raises ComboSelChange.
        Private Sub grd_EditingControlShowing(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs) Handles grd.EditingControlShowing
            RemoveHandler e.Control.KeyDown, AddressOf grd_KeyDown
            AddHandler e.Control.KeyDown, AddressOf grd_KeyDown
            RemoveHandler e.Control.KeyPress, AddressOf grd_KeyPress
            AddHandler e.Control.KeyPress, AddressOf grd_KeyPress
            Dim cboEdit As ComboBox = TryCast(e.Control, ComboBox)
            If cboEdit IsNot Nothing Then
                RemoveHandler cboEdit.SelectionChangeCommitted, AddressOf ComboPicked
                AddHandler cboEdit.SelectionChangeCommitted, AddressOf ComboPicked
            End If
        End Sub

        ' ComboSelChange is raised once the pick is in the cell and the grid is done with the edit,
        ' as its handler may rewrite the cell and its list.
        Private Sub ComboPicked(ByVal sender As Object, ByVal e As EventArgs)
            Dim intCol As Integer = grd.CurrentCell.ColumnIndex + 1
            Dim intRow As Integer = grd.CurrentCell.RowIndex + 1
            BeginInvoke(New MethodInvoker(Sub()
                                              grd.EndEdit()
                                              RaiseEvent ComboSelChange(Me, New _DSpreadEvents_ComboSelChangeEvent(intCol, intRow))
                                          End Sub))
        End Sub

        ' With TextTip on, hovering a cell raises TextTipFetch; the tip it asks for is shown under the cell.
        Private Sub grd_CellMouseEnter(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles grd.CellMouseEnter
            If TextTip = 0 Or e.RowIndex < 0 Or e.ColumnIndex < 0 Then Exit Sub
            Dim objArgs As New _DSpreadEvents_TextTipFetchEvent(e.ColumnIndex + 1, e.RowIndex + 1, 0, 0, "", False)
            blnFetchCellNote = CStr(grd.Rows(e.RowIndex).Cells(e.ColumnIndex).Tag) <> ""
            RaiseEvent TextTipFetch(Me, objArgs)
            blnFetchCellNote = False
            If objArgs.showTip And objArgs.tipText <> "" Then
                Dim objRect As Rectangle = grd.GetCellDisplayRectangle(e.ColumnIndex, e.RowIndex, False)
                tipCell.Show(WrapTip(objArgs.tipText, objArgs.multiLine, objArgs.tipWidth), grd, objRect.Left, objRect.Bottom)
            End If
        End Sub

        Private Sub grd_CellMouseLeave(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles grd.CellMouseLeave
            tipCell.Hide(grd)
        End Sub

        ' A multi-line tip is broken into lines no wider than tipWidth (twips).
        Private Function WrapTip(ByVal strText As String, ByVal intMultiLine As Short, ByVal intTipWidth As Integer) As String
            Dim strLine As String = ""
            Dim strResult As String = ""
            If intMultiLine = 0 Or intTipWidth <= 0 Then Return strText
            For Each strWord As String In Split(strText, " ")
                If strLine <> "" AndAlso TextRenderer.MeasureText(strLine & " " & strWord, grd.Font).Width > intTipWidth / 15 Then
                    strResult = strResult & strLine & vbCrLf
                    strLine = ""
                End If
                If strLine <> "" Then strLine = strLine & " "
                strLine = strLine & strWord
            Next
            Return strResult & strLine
        End Function

    End Class

End Namespace
