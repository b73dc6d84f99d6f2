' Stand-in for the control arrays of the VB6 compatibility library
' (Microsoft.VisualBasic.Compatibility.VB6), which is not to be had here: each array keeps its
' controls under the index that the designer gives them and raises the events the forms handle,
' with the control as sender.
Imports System.Collections.Generic
Imports System.ComponentModel
Imports System.Windows.Forms

Namespace Microsoft.VisualBasic.Compatibility.VB6

    Public MustInherit Class BaseControlArray(Of T As Component)
        Inherits Component
        Implements ISupportInitialize
        Implements IEnumerable(Of T)

        Private ReadOnly m_Items As New Dictionary(Of Short, T)

        ''' <summary>
        ''' Only a constructor that takes a container exists in this stub, and it adds the array to
        ''' that container. The library's arrays also have a constructor that takes none.
        ''' </summary>
        Protected Sub New(ByVal container As IContainer)
            container.Add(Me)
        End Sub

        Default Public ReadOnly Property Item(ByVal index As Short) As T
            Get
                Return m_Items(index)
            End Get
        End Property

        Public Function GetIndex(ByVal o As Object) As Short
            For Each pair As KeyValuePair(Of Short, T) In m_Items
                If pair.Value Is o Then Return pair.Key
            Next
            Throw New ArgumentException("The control is not in this array.")
        End Function

        Public Sub SetIndex(ByVal o As T, ByVal index As Short)
            If Not m_Items.ContainsValue(o) Then HookEvents(o)
            m_Items(index) = o
        End Sub

        Protected Overridable Sub HookEvents(ByVal o As T)
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub

        ''' <summary>The controls in the order of their indexes, as For Each takes them.</summary>
        Public Function GetEnumerator() As IEnumerator(Of T) Implements IEnumerable(Of T).GetEnumerator
            Dim keys As New List(Of Short)(m_Items.Keys)
            keys.Sort()
            Return keys.ConvertAll(Function(k) m_Items(k)).GetEnumerator()
        End Function

        Private Function GetEnumerator1() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
            Return GetEnumerator()
        End Function
    End Class

    Public Class LabelArray
        Inherits BaseControlArray(Of Label)
        ''' <summary>
        ''' Only Click is passed on here. The library's LabelArray also passes on the label's other
        ''' events, such as DoubleClick and MouseDown.
        ''' </summary>
        Public Event Click As EventHandler

        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub

        Protected Overrides Sub HookEvents(ByVal o As Label)
            AddHandler o.Click, Sub(s, e) RaiseEvent Click(s, e)
        End Sub
    End Class

    ''' <summary>
    ''' This stub's PanelArray raises no events, while the library's passes on the panels' events,
    ''' such as Click.
    ''' </summary>
    Public Class PanelArray
        Inherits BaseControlArray(Of Panel)

        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub
    End Class

    Public Class ComboBoxArray
        Inherits BaseControlArray(Of ComboBox)
        Public Event Enter As EventHandler
        Public Event Leave As EventHandler
        Public Event KeyDown As KeyEventHandler
        Public Event SelectedIndexChanged As EventHandler

        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub

        Protected Overrides Sub HookEvents(ByVal o As ComboBox)
            AddHandler o.Enter, Sub(s, e) RaiseEvent Enter(s, e)
            AddHandler o.Leave, Sub(s, e) RaiseEvent Leave(s, e)
            AddHandler o.KeyDown, Sub(s, e) RaiseEvent KeyDown(s, e)
            AddHandler o.SelectedIndexChanged, Sub(s, e) RaiseEvent SelectedIndexChanged(s, e)
        End Sub
    End Class

    Public Class TextBoxArray
        Inherits BaseControlArray(Of TextBox)
        Public Event Enter As EventHandler
        Public Event Leave As EventHandler
        Public Event KeyDown As KeyEventHandler

        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub

        Protected Overrides Sub HookEvents(ByVal o As TextBox)
            AddHandler o.Enter, Sub(s, e) RaiseEvent Enter(s, e)
            AddHandler o.Leave, Sub(s, e) RaiseEvent Leave(s, e)
            AddHandler o.KeyDown, Sub(s, e) RaiseEvent KeyDown(s, e)
        End Sub
    End Class

    Public Class RadioButtonArray
        Inherits BaseControlArray(Of RadioButton)
        Public Event CheckedChanged As EventHandler

        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub

        Protected Overrides Sub HookEvents(ByVal o As RadioButton)
            AddHandler o.CheckedChanged, Sub(s, e) RaiseEvent CheckedChanged(s, e)
        End Sub
    End Class

    Public Class ToolStripMenuItemArray
        Inherits BaseControlArray(Of ToolStripMenuItem)
        Public Event Click As EventHandler

        Public Sub New(ByVal container As IContainer)
            MyBase.New(container)
        End Sub

        Protected Overrides Sub HookEvents(ByVal o As ToolStripMenuItem)
            AddHandler o.Click, Sub(s, e) RaiseEvent Click(s, e)
        End Sub
    End Class

End Namespace
