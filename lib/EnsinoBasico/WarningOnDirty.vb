Imports SWF = System.Windows.Forms

Namespace EnsinoBasico

    ''' <summary>
    ''' Tracks unsaved changes: an edit in a watched control (or in any control inside it) sets
    ''' IsInEditMode, which the form asks about before closing. While dirty, the watched containers
    ''' wear the warning template; when clean again they get their own template back.
    ''' </summary>
    Public Class WarningOnDirty

        ''' <summary>
        ''' Every control already hooked; Vigia checks it so a control listed twice, or reached
        ''' again through a parent, gets its handlers once.
        ''' </summary>
        Private ReadOnly _vigiados As New List(Of SWF.Control)
        ''' <summary>
        ''' Alterado checks the sender and each of its parents against this set; entries are never
        ''' removed.
        ''' </summary>
        Private ReadOnly _excluidos As New HashSet(Of SWF.Control)
        ''' <summary>
        ''' Only the Gizmox controls passed straight to SetControlsToHandlerWhenDirty, not their
        ''' children, each with the template it had when first registered.
        ''' </summary>
        Private ReadOnly _templatesOriginais As New Dictionary(Of Gizmox.WebGUI.Forms.Control, String)
        ''' <summary>
        ''' The template put on the registered containers while dirty; set it through
        ''' SetWarningCostumeTemplate before the first edit.
        ''' </summary>
        Private _templateAviso As String = ""
        ''' <summary>
        ''' Gates only Alterado: setting IsInEditMode directly still switches templates while
        ''' tracking is suspended.
        ''' </summary>
        Private _activo As Boolean = True
        Private _emEdicao As Boolean

        Public Property IsInEditMode As Boolean
            Get
                Return _emEdicao
            End Get
            Set(value As Boolean)
                _emEdicao = value
                ' Runs on every set, even to the same value: True puts the warning template on
                ' each registered container, False gives each its own back.
                If value Then
                    For Each c In _templatesOriginais.Keys
                        c.CustomTemplate = _templateAviso
                    Next
                Else
                    SetOriginalWarningControlTemplate()
                End If
            End Set
        End Property

        Public Sub SetControlsToHandlerWhenDirty(ParamArray ctrls As SWF.Control())
            For Each c In ctrls
                Dim g = TryCast(c, Gizmox.WebGUI.Forms.Control)
                ' The ContainsKey guard keeps the first template, so registering a container again
                ' while it wears the warning template does not store that as its own.
                If g IsNot Nothing AndAlso Not _templatesOriginais.ContainsKey(g) Then _templatesOriginais(g) = g.CustomTemplate
                Vigia(c)
            Next
        End Sub

        ''' <summary>Edits in this control (and inside it) no longer mark the form dirty.</summary>
        Public Sub RemoveControlToHandlerWhenDirty(ctrl As SWF.Control)
            ' Checked at edit time, so it also covers controls hooked earlier and children added
            ' later; their handlers stay attached.
            _excluidos.Add(ctrl)
        End Sub

        Public Sub SetWarningCostumeTemplate(template As String)
            ' Used at the next switch to dirty; containers already showing a warning keep the old
            ' template.
            _templateAviso = template
        End Sub

        ''' <summary>False suspends the tracking (e.g. while a form is being filled); True resumes it.</summary>
        Public Sub SetWarningsToEnableTo(enabled As Boolean)
            _activo = enabled
        End Sub

        ''' <summary>
        ''' Restores the containers only; _emEdicao stays as it was, whereas setting IsInEditMode to
        ''' False does both.
        ''' </summary>
        Public Sub SetOriginalWarningControlTemplate()
            For Each par In _templatesOriginais
                par.Key.CustomTemplate = par.Value
            Next
        End Sub

        Private Sub Vigia(c As SWF.Control)
            If _vigiados.Contains(c) Then Return
            _vigiados.Add(c)
            If TypeOf c Is SWF.TextBoxBase Then
                AddHandler c.TextChanged, AddressOf Alterado
            ElseIf TypeOf c Is SWF.ComboBox Then
                AddHandler DirectCast(c, SWF.ComboBox).SelectedIndexChanged, AddressOf Alterado
                ' A combo box is dirtied both by picking an item and by typing text.
                AddHandler c.TextChanged, AddressOf Alterado
            ElseIf TypeOf c Is SWF.CheckBox Then
                AddHandler DirectCast(c, SWF.CheckBox).CheckedChanged, AddressOf Alterado
            ElseIf TypeOf c Is SWF.RadioButton Then
                AddHandler DirectCast(c, SWF.RadioButton).CheckedChanged, AddressOf Alterado
            ElseIf TypeOf c Is SWF.DateTimePicker Then
                AddHandler DirectCast(c, SWF.DateTimePicker).ValueChanged, AddressOf Alterado
            ElseIf TypeOf c Is SWF.ListBox Then
                AddHandler DirectCast(c, SWF.ListBox).SelectedIndexChanged, AddressOf Alterado
            ElseIf TypeOf c Is SWF.DataGridView Then
                Dim dg = DirectCast(c, SWF.DataGridView)
                AddHandler dg.CellValueChanged, AddressOf Alterado
                AddHandler dg.RowsAdded, AddressOf Alterado
                AddHandler dg.RowsRemoved, AddressOf Alterado
            End If
            ' Only children present now are hooked; controls added to a watched container later
            ' are not watched.
            For Each filho As SWF.Control In c.Controls
                Vigia(filho)
            Next
        End Sub

        Private Sub Alterado(sender As Object, e As EventArgs)
            If Not _activo Then Return
            Dim c = TryCast(sender, SWF.Control)
            ' Walks from the sender up through its parents: a text box inside an excluded panel is
            ' ignored.
            While c IsNot Nothing
                If _excluidos.Contains(c) Then Return
                c = c.Parent
            End While
            ' Only the first edit of a dirty period sets the property, so the templates are
            ' written once rather than on every keystroke.
            If Not _emEdicao Then IsInEditMode = True
        End Sub

    End Class

End Namespace
