Imports System.ComponentModel

''' <summary>
''' BindingList that can sort on any bound property and later return to the order it had before the
''' first sort.
''' </summary>
Public Class MyBindingList(Of T)
    Inherits BindingList(Of T)
    Private m_SortProperty As PropertyDescriptor = Nothing
    Private m_SortDirection As ListSortDirection = ListSortDirection.Ascending
    Private m_IsSorted As Boolean
    Private m_OriginalCollection As New List(Of T)

    Public Sub New()

    End Sub

    Protected Overrides ReadOnly Property SupportsSortingCore() As Boolean
        Get
            Return True
        End Get
    End Property

    Protected Overrides ReadOnly Property IsSortedCore() As Boolean
        Get
            Return m_IsSorted
        End Get
    End Property

    Protected Overrides ReadOnly Property SortDirectionCore() As ListSortDirection
        Get
            Return m_SortDirection
        End Get
    End Property

    Protected Overrides ReadOnly Property SortPropertyCore() As PropertyDescriptor
        Get
            Return m_SortProperty
        End Get
    End Property

    Protected Overrides Sub ApplySortCore(ByVal prop As System.ComponentModel.PropertyDescriptor, _
                                          ByVal direction As System.ComponentModel.ListSortDirection)
        m_SortDirection = direction
        m_SortProperty = prop
        'save the original collection order unsorted
        'so that we can restore it on remove sort
        If m_OriginalCollection.Count = 0 Then
            ' Runs only while no snapshot exists, so a second sort on another column still
            ' restores the order from before the first sort.
            m_OriginalCollection.AddRange(Me)
        End If
        ' Items is a List(Of T) unless another list is passed to the base constructor, which the
        ' parameterless New here never does. Sort reorders that list in place and raises no
        ' per-item events.
        Dim items As List(Of T) = DirectCast(Me.Items, List(Of T))
        'exit if nothing to sort
        If IsNothing(items) Then Exit Sub
        Dim pcomp As New SortComparer(Of T)(prop, direction)
        items.Sort(pcomp)
        m_IsSorted = True
        ' The in-place Sort raised nothing, so this Reset with index -1 is what makes bound grids
        ' reread every row.
        Me.OnListChanged(New ListChangedEventArgs(ListChangedType.Reset, -1))
    End Sub

    Private Class SortComparer(Of CustomType)
        Implements IComparer(Of CustomType)
        Private m_PropDesc As PropertyDescriptor
        Private m_Direction As ListSortDirection
        Public Sub New(ByVal propDesc As PropertyDescriptor, _
                    ByVal direction As ListSortDirection)
            m_PropDesc = propDesc
            m_Direction = direction
        End Sub
        Public Function Compare(ByVal x As CustomType, _
                               ByVal y As CustomType) As Integer _
                               Implements IComparer(Of CustomType).Compare
            Dim xValue As Object = m_PropDesc.GetValue(x)
            Dim yValue As Object = m_PropDesc.GetValue(y)
            Return CompareValues(xValue, yValue, m_Direction)
        End Function
        Private Function CompareValues(ByVal xValue As Object, _
                                      ByVal yValue As Object, _
                                      ByVal direction As ListSortDirection) _
                                      As Integer
            Dim retValue As Integer
            ' When only y is comparable, its result is negated so the sign still means x against
            ' y: y.CompareTo(x) = 1 becomes -1. Values that are neither comparable nor equal are
            ' compared as text.
            If TypeOf xValue Is IComparable Then
                retValue = DirectCast(xValue, IComparable).CompareTo(yValue)
            ElseIf TypeOf yValue Is IComparable Then
                retValue = -DirectCast(yValue, IComparable).CompareTo(xValue)
            ElseIf Object.Equals(xValue, yValue) Then
                retValue = 0
            Else
                retValue = xValue.ToString().CompareTo(yValue.ToString())
            End If
            ' Descending only flips the sign of the ascending result.
            If direction = ListSortDirection.Ascending Then
                Return retValue
            Else
                Return retValue * -1
            End If
        End Function
    End Class

    ''' <summary>
    ''' Clear and each Add raise ListChanged on the list. The snapshot is emptied afterwards so the
    ''' next sort takes a fresh one.
    ''' </summary>
    Protected Overrides Sub RemoveSortCore()
        If m_IsSorted Then
            Me.Clear()
            For Each item As T In m_OriginalCollection
                Me.Add(item)
            Next
            m_OriginalCollection.Clear()
            m_SortProperty = Nothing
            m_IsSorted = False
        End If
    End Sub
End Class

Public Class MyTextBoxColumn
    Inherits DataGridViewTextBoxColumn
    ' definition of the cell that is used when the CellTemplate
    ' or initialization of new rows are used
    Public Sub New()
        Me.CellTemplate = New MyTextBoxCell
    End Sub
    Public Overrides Property CellTemplate() As DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As DataGridViewCell)
            ' The check accepts Nothing, MyTextBoxCell or any of its base types; a class derived
            ' from MyTextBoxCell is rejected.
            If value IsNot Nothing AndAlso Not value.GetType().IsAssignableFrom(GetType(MyTextBoxCell)) Then
                Throw New InvalidCastException("In MyTextBoxColumn.CellTemplate() must be a MyTextBoxCell")
            End If
            MyBase.CellTemplate = value
        End Set
    End Property

End Class
Public Class MyTextBoxCell
    Inherits DataGridViewTextBoxCell
    ' definition of the Editing Control (TextBox) that is associated to the cell
    Public Sub New()
    End Sub
    Public Overrides ReadOnly Property EditType() As System.Type
        Get
            Return GetType(MyTextBoxEditingControl)
        End Get
    End Property

    ' Mono converts the typed text before CellValidating and never raises CellParsing, which here
    ' makes the value from what CellValidating checked: under Mono the typed text goes on as it is
    ' and CellParsing is raised when it is stored, after CellValidating as on .NET.
    Private m_testo As Object
    Public Overrides Function ParseFormattedValue(ByVal formattedValue As Object, ByVal cellStyle As DataGridViewCellStyle, ByVal formattedValueTypeConverter As TypeConverter, ByVal valueTypeConverter As TypeConverter) As Object
        If SU_MONO Then
            m_testo = formattedValue
            Return formattedValue
        End If
        Return MyBase.ParseFormattedValue(formattedValue, cellStyle, formattedValueTypeConverter, valueTypeConverter)
    End Function

    Protected Overrides Function SetValue(ByVal rowIndex As Integer, ByVal value As Object) As Boolean
        If value IsNot Nothing AndAlso value Is m_testo Then
            m_testo = Nothing
            value = riga_nuova_Mono.Valore_analizzato(Me, rowIndex, value, Function(testo) MyBase.ParseFormattedValue(testo, Me.InheritedStyle, Nothing, Nothing))
        End If
        Return MyBase.SetValue(rowIndex, value)
    End Function

End Class
Class MyTextBoxEditingControl
    Inherits DataGridViewTextBoxEditingControl
    Public Sub New()

    End Sub
    ''' <summary>
    ''' Enter becomes a queued Tab, so focus moves to the next cell rather than the row below.
    ''' Returning True stops the grid from processing Enter itself.
    ''' </summary>
    Public Overrides Function EditingControlWantsInputKey(ByVal key As System.Windows.Forms.Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean
        Select Case key
            Case (Keys.Enter)
                SendKeys.Send("{TAB}")
                Return True
            Case Else
                Return MyBase.EditingControlWantsInputKey(key, dataGridViewWantsInputKey)
        End Select
    End Function
End Class

Public Class MyComboBoxColumn
    Inherits DataGridViewComboBoxColumn
    ' definition of the cell that is used when a new empty row is shown
    ' or when the CellTemplate is initialized
    Public Sub New()
        Me.CellTemplate = New MyComboBoxCell
    End Sub
    Public Overrides Property CellTemplate() As DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As DataGridViewCell)
            If value IsNot Nothing AndAlso Not value.GetType().IsAssignableFrom(GetType(MyComboBoxCell)) Then
                Throw New InvalidCastException("In MyComboBoxColumn.CellTemplate() must be a MyComboBoxCell")
            End If
            MyBase.CellTemplate = value
        End Set
    End Property
End Class
Public Class MyComboBoxCell
    Inherits DataGridViewComboBoxCell
    ' definition of the editing control of the cell
    Public Sub New()
    End Sub
    Public Overrides ReadOnly Property EditType() As System.Type
        Get
            Return GetType(MyComboBoxEditingControl)
        End Get
    End Property

    ' As in MyTextBoxCell: Mono converts the picked text with the type's converter before
    ' CellValidating ("Saldo neg. extra" is no tipo_rimessa), so the cell never left edit mode.
    Private m_testo As Object
    Public Overrides Function ParseFormattedValue(ByVal formattedValue As Object, ByVal cellStyle As DataGridViewCellStyle, ByVal formattedValueTypeConverter As TypeConverter, ByVal valueTypeConverter As TypeConverter) As Object
        If SU_MONO Then
            m_testo = formattedValue
            Return formattedValue
        End If
        Return MyBase.ParseFormattedValue(formattedValue, cellStyle, formattedValueTypeConverter, valueTypeConverter)
    End Function

    Protected Overrides Function SetValue(ByVal rowIndex As Integer, ByVal value As Object) As Boolean
        If value IsNot Nothing AndAlso value Is m_testo Then
            m_testo = Nothing
            value = riga_nuova_Mono.Valore_analizzato(Me, rowIndex, value, Function(testo) MyBase.ParseFormattedValue(testo, Me.InheritedStyle, Nothing, Nothing))
        End If
        Return MyBase.SetValue(rowIndex, value)
    End Function

End Class
Class MyComboBoxEditingControl
    Inherits DataGridViewComboBoxEditingControl

    Public Sub New()

    End Sub

    ''' <summary>
    ''' Same Enter-to-Tab rule as the text cell, so both column kinds advance the same way.
    ''' </summary>
    Public Overrides Function EditingControlWantsInputKey(ByVal key As System.Windows.Forms.Keys, ByVal dataGridViewWantsInputKey As Boolean) As Boolean
        Select Case key
            Case (Keys.Enter)
                SendKeys.Send("{TAB}")
                Return True
            Case Else
                Return MyBase.EditingControlWantsInputKey(key, dataGridViewWantsInputKey)
        End Select
    End Function
End Class

Public Class MyCheckBoxColumn
    Inherits DataGridViewCheckBoxColumn
    ' definition of the cell that is used when a new empty row is shown
    ' or when the CellTemplate is initialized
    Public Sub New()
        Me.CellTemplate = New MyCheckBoxCell
    End Sub
    Public Overrides Property CellTemplate() As DataGridViewCell
        Get
            Return MyBase.CellTemplate
        End Get
        Set(ByVal value As DataGridViewCell)
            If value IsNot Nothing AndAlso Not value.GetType().IsAssignableFrom(GetType(MyCheckBoxCell)) Then
                Throw New InvalidCastException("In MyCheckBoxColumn.CellTemplate() must be a MyCheckBoxCell")
            End If
            MyBase.CellTemplate = value
        End Set
    End Property
End Class
Public Class MyCheckBoxCell
    Inherits DataGridViewCheckBoxCell

    Public Sub New()
        ' White selection background keeps a selected checkbox cell from showing the highlight
        ' colour.
        Me.Style.SelectionBackColor = System.Drawing.Color.White
        Me.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
        ' The cell stores 1 and 0 instead of True and False.
        Me.TrueValue = 1
        Me.FalseValue = 0
    End Sub

    Protected Overrides Function GetFormattedValue(ByVal value As Object, ByVal rowIndex As Integer, ByRef cellStyle As DataGridViewCellStyle, ByVal valueTypeConverter As TypeConverter, ByVal formattedValueTypeConverter As TypeConverter, ByVal context As DataGridViewDataErrorContexts) As Object
        ' CInt(Nothing) is 0, so an empty value shows unchecked. A Boolean True converts to -1 and
        ' also shows unchecked, so only the integer 1 displays as checked.
        If (CInt(value) = 1) Then
            value = 1
        Else
            value = 0
        End If
        Return MyBase.GetFormattedValue(value, rowIndex, cellStyle, valueTypeConverter, formattedValueTypeConverter, context)
    End Function

End Class

''' <summary>
''' Mono's DataGridView bound to a list adds a new row's item in a state of its own: taking away
''' its placeholder row it moves the current cell off it and cancels that state, so it adds a second
''' item; leaving a cell of the row ends the row, adds the next one and cancels it, and the Tab then
''' lands on rows that are gone. Under Mono the item added is at once an ordinary row with the new
''' row below it, filled by DefaultValuesNeeded, which Mono never raises.
''' </summary>
Public Module riga_nuova_Mono
    Private Const PRIVATO As Reflection.BindingFlags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
    Private m_colonna As Integer = -1
    Private m_intatta As Object
    Private m_invio As Boolean

    ' The typed text that MyTextBoxCell and MyComboBoxCell let go on under Mono, made a value when it
    ' is stored: by CellParsing, which Mono never raises, or else by the cell's own conversion.
    Public Function Valore_analizzato(ByVal cella As DataGridViewCell, ByVal rowIndex As Integer, ByVal testo As Object, ByVal converti As Func(Of Object, Object)) As Object
        Dim e As New DataGridViewCellParsingEventArgs(rowIndex, cella.ColumnIndex, testo, cella.ValueType, cella.InheritedStyle)
        GetType(DataGridView).GetMethod("OnCellParsing", PRIVATO).Invoke(cella.DataGridView, New Object() {e})
        Return If(e.ParsingApplied, e.Value, converti(testo))
    End Function

    Public Sub Aggancia(ByVal griglia As DataGridView)
        If Not SU_MONO Then Exit Sub
        AddHandler griglia.UserDeletedRow, AddressOf Riga_nuova_tolta
        AddHandler griglia.UserAddedRow, AddressOf Riga_nuova_aggiunta
        AddHandler griglia.EditingControlShowing, AddressOf Controllo_della_cella
        AddHandler griglia.CellValueChanged, AddressOf Valore_cambiato
        AddHandler griglia.RowLeave, AddressOf Riga_lasciata
        AddHandler griglia.MouseDown, AddressOf Intestazione_di_riga
        AddHandler griglia.KeyDown, AddressOf Invio_della_griglia
        AddHandler griglia.KeyDown, AddressOf Esc_della_griglia
        AddHandler griglia.MouseDown, AddressOf Clic_della_griglia
        AddHandler griglia.Leave, AddressOf Griglia_lasciata
        AddHandler griglia.CellValidating, AddressOf Valore_rifiutato
    End Sub

    ' .NET's click gives the grid the keyboard; Mono's makes it its container's active control
    ' but sends it the keyboard only while the window holds it (not after a file dialog, nor once
    ' the tab page that held it is taken away).
    Private Sub Clic_della_griglia(ByVal sender As Object, ByVal e As MouseEventArgs)
        If Not CType(sender, Control).ContainsFocus Then CType(sender, Control).Focus()
    End Sub

    ' Mono raises this only while it takes away its placeholder row to add the item: the row is
    ' still being added, in the column clicked.
    Private Sub Riga_nuova_tolta(ByVal sender As Object, ByVal e As DataGridViewRowEventArgs)
        m_colonna = CType(sender, DataGridView).CurrentCellAddress.X
        GetType(DataGridView).GetField("new_row_editing", PRIVATO).SetValue(sender, True)
    End Sub

    Private Sub Riga_nuova_aggiunta(ByVal sender As Object, ByVal e As DataGridViewRowEventArgs)
        Dim griglia As DataGridView = CType(sender, DataGridView)
        GetType(DataGridView).GetMethod("OnDefaultValuesNeeded", PRIVATO).Invoke(griglia, New Object() {e})
        CType(griglia.DataSource, ICancelAddNew).EndNew(e.Row.Index)
        GetType(DataGridView).GetField("new_row_editing", PRIVATO).SetValue(griglia, False)
        GetType(DataGridView).GetMethod("PrepareEditingRow", PRIVATO).Invoke(griglia, New Object() {False, False})
        If m_colonna >= 0 AndAlso griglia.CurrentCellAddress.X <> m_colonna Then griglia.CurrentCell = e.Row.Cells(m_colonna)
        m_colonna = -1
        m_intatta = e.Row.DataBoundItem
    End Sub

    ' .NET cancels the item of a new row left with none of its values changed: so is it dropped
    ' here, once Mono has left the row.
    Private Sub Valore_cambiato(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        If e.RowIndex >= 0 AndAlso CType(sender, DataGridView).Rows(e.RowIndex).DataBoundItem Is m_intatta Then m_intatta = Nothing
    End Sub

    Private Sub Riga_lasciata(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs)
        Dim griglia As DataGridView = CType(sender, DataGridView)
        Dim riga As Object = m_intatta
        If riga Is Nothing OrElse griglia.CurrentRow.DataBoundItem IsNot riga Then Exit Sub
        m_intatta = Nothing
        griglia.BeginInvoke(New MethodInvoker(Sub() Togli(griglia, riga)))
    End Sub

    ' Taking away a row above the current one, Mono moves its current cell through it and leaves
    ' the address on the old index: the current cell is set again.
    Private Sub Togli(ByVal griglia As DataGridView, ByVal riga As Object)
        Dim corrente As DataGridViewCell = griglia.CurrentCell
        If corrente IsNot Nothing AndAlso corrente.OwningRow.DataBoundItem Is riga Then Exit Sub
        Dim intatta As Object = m_intatta
        CType(griglia.DataSource, IList).Remove(riga)
        m_intatta = intatta
        If corrente IsNot Nothing Then griglia.CurrentCell = corrente
    End Sub

    ' .NET cancels a new row left untouched at an Escape out of edit mode, and when OK validates
    ' the grid (.NET's PerformClick validates the active control); Mono does neither: the item is
    ' dropped here, the current cell put first on the row above (Mono would move it onto the new
    ' row, which adds an item again).
    Public Sub Annulla(ByVal griglia As DataGridView)
        Dim riga As Object = m_intatta
        If riga Is Nothing OrElse griglia.CurrentRow Is Nothing OrElse griglia.IsCurrentCellInEditMode OrElse griglia.CurrentRow.DataBoundItem IsNot riga Then Exit Sub
        m_intatta = Nothing
        Dim sopra As Integer = griglia.CurrentCellAddress.Y - 1
        griglia.CurrentCell = If(sopra >= 0, griglia.Rows(sopra).Cells(griglia.CurrentCellAddress.X), Nothing)
        CType(griglia.DataSource, IList).Remove(riga)
    End Sub

    ' A value refused keeps the keyboard in its cell on .NET. Mono, refusing it as the focus leaves
    ' for a click elsewhere (OK), leaves the keyboard on a container: it is given back to the cell.
    Private Sub Valore_rifiutato(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs)
        Dim griglia As DataGridView = CType(sender, DataGridView)
        If e.Cancel Then griglia.BeginInvoke(New MethodInvoker(Sub() If griglia.EditingControl IsNot Nothing Then griglia.EditingControl.Focus()))
    End Sub

    ' .NET leaves a grid's untouched new row cancelled when the grid is left; Mono keeps its item.
    Private Sub Griglia_lasciata(ByVal sender As Object, ByVal e As EventArgs)
        Annulla(CType(sender, DataGridView))
    End Sub

    Private Function Griglie(ByVal c As Control) As IEnumerable(Of DataGridView)
        Return c.Controls.Cast(Of Control).SelectMany(Function(x) If(TypeOf x Is DataGridView, {CType(x, DataGridView)}, Griglie(x)))
    End Function

    ' On .NET OK validates the grid being edited, which commits its cell or, refused, keeps the
    ' window open with the keyboard in the cell (Valore_rifiutato). Mono's PerformClick validates nothing:
    ' here the grids of the window end their edit.
    Public Function Fine_modifica(ByVal finestra As Form) As Boolean
        Return Griglie(finestra).All(Function(g) g.EndEdit())
    End Function

    Public Delegate Sub Procedura_della_finestra(ByRef m As Message)

    ' Mono, active again once a message box is closed, selects anew its active control, the outer
    ' container, and raises Leave on the controls within it: a grid being edited checks its cell a
    ' second time (the message comes twice) and loses the keyboard. .NET gives the focus back to the
    ' control that had it: under Mono that control is the one selected, then the container is put
    ' back as the window's active control.
    ' The close box of a modal window validates nothing on .NET: the window closes through its own
    ' FormClosing. Mono's grid, still editing a cell, throws when FormClosing empties its list: the
    ' edit is cancelled first.
    Public Sub Messaggio_della_finestra(ByVal finestra As Form, ByRef m As Message, ByVal base As Procedura_della_finestra)
        If SU_MONO AndAlso m.Msg = &H10 Then
            For Each g As DataGridView In Griglie(finestra) : g.CancelEdit() : Next
        End If
        If SU_MONO AndAlso m.Msg = &H6 AndAlso m.WParam <> IntPtr.Zero AndAlso TypeOf finestra.ActiveControl Is ContainerControl Then
            Dim esterno As Control = finestra.ActiveControl
            Dim attivo As Control = esterno
            While TypeOf attivo Is ContainerControl AndAlso CType(attivo, ContainerControl).ActiveControl IsNot Nothing
                attivo = CType(attivo, ContainerControl).ActiveControl
            End While
            Dim campo As Reflection.FieldInfo = GetType(ContainerControl).GetField("active_control", PRIVATO)
            campo.SetValue(finestra, attivo)
            base(m)
            If campo.GetValue(finestra) Is attivo Then campo.SetValue(finestra, esterno)
        Else
            base(m)
        End If
    End Sub

    Private Sub Esc_della_griglia(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Escape AndAlso Not CType(sender, DataGridView).IsCurrentCellInEditMode Then Annulla(CType(sender, DataGridView))
    End Sub

    ' On .NET the project's PreviewKeyDown and KeyDown move Return to the next cell, reset a cell on
    ' Delete and open a list on Down. Under DoEvents Mono raises no PreviewKeyDown, so both are
    ' raised again here; and Mono acts on the key after KeyDown even when a handler took it (moves
    ' down), so a key taken is taken from Mono.
    Private Sub Invio_della_griglia(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode <> Keys.Return AndAlso e.KeyCode <> Keys.Delete AndAlso e.KeyCode <> Keys.Down Then Exit Sub
        If Not e.Handled AndAlso Not m_invio Then
            m_invio = True
            GetType(Control).GetMethod("OnPreviewKeyDown", PRIVATO).Invoke(sender, New Object() {New PreviewKeyDownEventArgs(e.KeyData)})
            GetType(Control).GetMethod("OnKeyDown", PRIVATO).Invoke(sender, New Object() {e})
            m_invio = False
        End If
        If m_invio AndAlso Not e.Handled AndAlso e.KeyCode = Keys.Delete Then Sopra_la_riga_nuova(CType(sender, DataGridView))
        If e.Handled OrElse Not m_invio Then GetType(KeyEventArgs).GetField("key_data", PRIVATO).SetValue(e, Keys.None)
    End Sub

    ' Removing the current row, the last above the new row, Mono makes the new row current and adds
    ' its item while the row goes; .NET makes the row above current.
    Private Sub Sopra_la_riga_nuova(ByVal griglia As DataGridView)
        Dim riga As Integer = griglia.CurrentCellAddress.Y
        If riga < 1 OrElse riga <> griglia.NewRowIndex - 1 OrElse Not griglia.Rows(riga).Selected Then Exit Sub
        Dim scelte As DataGridViewRow() = griglia.SelectedRows.Cast(Of DataGridViewRow).ToArray()
        griglia.CurrentCell = griglia.Rows(riga - 1).Cells(griglia.CurrentCellAddress.X)
        For Each r As DataGridViewRow In scelte : r.Selected = True : Next
    End Sub

    ' A click on a row header makes the row's first cell current on .NET; Mono leaves the current
    ' cell where it was, so Delete reset that cell instead of removing the row picked.
    Private Sub Intestazione_di_riga(ByVal sender As Object, ByVal e As MouseEventArgs)
        Dim griglia As DataGridView = CType(sender, DataGridView)
        Dim punto As DataGridView.HitTestInfo = griglia.HitTest(e.X, e.Y)
        If punto.Type = DataGridViewHitTestType.RowHeader Then griglia.CurrentCell = griglia.Rows(punto.RowIndex).Cells.Cast(Of DataGridViewCell).First(Function(c) c.Visible)
    End Sub

    ' Mono's text box of a cell keeps the Tab, which .NET's hands to the grid: Mono moves to the
    ' next cell only where its message loop pre-processes the key, not under DoEvents. It keeps
    ' the Escape too (it wants every key but the arrows), which .NET's grid takes to cancel the edit.
    ' Mono's text cell edits in its own text box whatever EditType says, so MyTextBoxEditingControl
    ' never turns Return into a Tab: here Return in a MyTextBoxCell moves on as a Tab does.
    Private Sub Controllo_della_cella(ByVal sender As Object, ByVal e As DataGridViewEditingControlShowingEventArgs)
        RemoveHandler e.Control.KeyDown, AddressOf Tab_della_cella
        AddHandler e.Control.KeyDown, AddressOf Tab_della_cella
    End Sub

    Private Sub Tab_della_cella(ByVal sender As Object, ByVal e As KeyEventArgs)
        Dim griglia As DataGridView = CType(sender, IDataGridViewEditingControl).EditingControlDataGridView
        If e.KeyData = Keys.Return AndAlso TypeOf griglia.CurrentCell Is MyTextBoxCell Then e = New KeyEventArgs(Keys.Tab)
        If e.KeyCode <> Keys.Tab AndAlso e.KeyCode <> Keys.Escape Then Exit Sub
        e.Handled = CBool(GetType(DataGridView).GetMethod("ProcessDataGridViewKey", PRIVATO).Invoke(griglia, New Object() {e}))
        ' Mono's CancelEdit hides the text box and, unlike its EndEdit, gives the grid no keyboard.
        If e.KeyCode = Keys.Escape Then griglia.Focus()
    End Sub
End Module
