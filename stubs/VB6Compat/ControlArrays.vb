' Stand-in for the control arrays of Microsoft.VisualBasic.Compatibility.VB6 (the VB6 compatibility library, not on
' Mono/Linux): an indexed set of controls made by the designer (New XArray(components), SetIndex(control, i)) that
' raises one shared event with the control as sender; GetIndex finds a control's index. Only the members the forms call.
Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public MustInherit Class BaseControlArray
        Inherits Component
        Implements ISupportInitialize, IEnumerable

        Private ReadOnly m_Controls As New SortedList(Of Short, Object)
        Private ReadOnly m_Indices As New Dictionary(Of Object, Short)

        Public Sub New(ByVal Container As IContainer)
            Container.Add(Me)
        End Sub

        Public Sub SetIndex(ByVal o As Object, ByVal Index As Short)
            Dim isNew As Boolean = Not m_Indices.ContainsKey(o)
            If Not isNew Then m_Controls.Remove(m_Indices(o))
            m_Controls(Index) = o
            m_Indices(o) = Index
            If isNew Then HookUpControlEvents(o)
        End Sub

        Public Function GetIndex(ByVal o As Object) As Short
            Return m_Indices(o)
        End Function

        Protected Function BaseGetItem(ByVal Index As Short) As Object
            Return m_Controls(Index)
        End Function

        ''' <summary>Ties the control's events to the array's own events.</summary>
        Protected Overridable Sub HookUpControlEvents(ByVal o As Object)
        End Sub

        ''' <summary>The controls in the order of their indices.</summary>
        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return m_Controls.Values.GetEnumerator()
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>A control array of one control type: its controls by index.</summary>
    Public MustInherit Class ControlArray(Of T)
        Inherits BaseControlArray

        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Short) As T
            Get
                Return CType(BaseGetItem(Index), T)
            End Get
        End Property
    End Class

    ''' <summary>
    ''' Only Click is forwarded in this stub, while the compatibility library's ButtonArray also
    ''' raises many other events of its buttons, such as Enter, Leave and KeyPress.
    ''' </summary>
    Public Class ButtonArray
        Inherits ControlArray(Of Button)
        Public Event Click As EventHandler
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
            AddHandler CType(o, Button).Click, Sub(sender, e) RaiseEvent Click(sender, e)
        End Sub
    End Class

    ''' <summary>
    ''' This stub's LabelArray declares and forwards no events, unlike the compatibility library's
    ''' LabelArray, which raises its labels' events such as Click and MouseDown.
    ''' </summary>
    Public Class LabelArray
        Inherits ControlArray(Of Label)
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

    Public Class RadioButtonArray
        Inherits ControlArray(Of RadioButton)
        Public Event CheckedChanged As EventHandler
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
            AddHandler CType(o, RadioButton).CheckedChanged, Sub(sender, e) RaiseEvent CheckedChanged(sender, e)
        End Sub
    End Class

    Public Class TextBoxArray
        Inherits ControlArray(Of TextBox)
        Public Event Leave As EventHandler
        Public Event TextChanged As EventHandler
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
            Dim box As TextBox = CType(o, TextBox)
            AddHandler box.Leave, Sub(sender, e) RaiseEvent Leave(sender, e)
            AddHandler box.TextChanged, Sub(sender, e) RaiseEvent TextChanged(sender, e)
        End Sub
    End Class

    Public Class CheckBoxArray
        Inherits ControlArray(Of CheckBox)
        Public Event CheckStateChanged As EventHandler
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
            AddHandler CType(o, CheckBox).CheckStateChanged, Sub(sender, e) RaiseEvent CheckStateChanged(sender, e)
        End Sub
    End Class

    Public Class ComboBoxArray
        Inherits ControlArray(Of ComboBox)
        Public Event SelectedIndexChanged As EventHandler
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub

        Protected Overrides Sub HookUpControlEvents(ByVal o As Object)
            AddHandler CType(o, ComboBox).SelectedIndexChanged, Sub(sender, e) RaiseEvent SelectedIndexChanged(sender, e)
        End Sub
    End Class

    Public Class PanelArray
        Inherits ControlArray(Of Panel)
        Public Sub New(ByVal Container As IContainer)
            MyBase.New(Container)
        End Sub
    End Class

End Namespace
