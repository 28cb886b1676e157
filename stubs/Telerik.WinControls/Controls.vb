' Stand-in for Telerik UI for WinForms (commercial, not served by any registry): each control is the
' plain Windows Forms control it resembles, with the members SaferTool's forms use.
Imports Telerik.WinControls.Primitives

Namespace Telerik.WinControls.UI

    ''' <summary>
    ''' A borderless form whose outline is its Shape.
    ''' </summary>
    Public Class ShapedForm
        Inherits Form

        Private _Shape As RoundRectShape

        Public Property Shape As RoundRectShape
            Get
                Return _Shape
            End Get
            Set(value As RoundRectShape)
                _Shape = value
                FormBorderStyle = FormBorderStyle.None
                OnSizeChanged(EventArgs.Empty)
            End Set
        End Property

        Protected Overrides Sub OnSizeChanged(e As EventArgs)
            MyBase.OnSizeChanged(e)
            If _Shape IsNot Nothing Then Region = New Region(_Shape.CreatePath(New Rectangle(Point.Empty, Size)))
        End Sub
    End Class

    Public Class RadButton
        Inherits Button
        Implements ISupportInitialize

        Private ReadOnly _Root As RadElement = New RadElement().AddChildren(New RadButtonElement().AddChildren(
            New FillPrimitive(), New RadElement().AddChildren(New ImagePrimitive()), New BorderPrimitive()))

        Public Property DisplayStyle As DisplayStyle

        Public Function GetChildAt(index As Integer) As RadElement
            Return _Root.GetChildAt(index)
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RadGroupBox
        Inherits GroupBox
        Implements ISupportInitialize

        Public ReadOnly Property RootElement As RadElement = New RadElement().AddChildren(New RadElement().AddChildren(
            New RadElement().AddChildren(New FillPrimitive(), New BorderPrimitive()),
            New RadElement().AddChildren(New FillPrimitive(), New RadElement(), New RadElement().AddChildren(New RadElement(), New TextPrimitive())),
            New RadElement().AddChildren(New FillPrimitive())))

        Public Property HeaderText As String
            Get
                Return Text
            End Get
            Set(value As String)
                Text = value
            End Set
        End Property

        Public Function GetChildAt(index As Integer) As RadElement
            Return RootElement.GetChildAt(index)
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RadRadioButton
        Inherits RadioButton
        Implements ISupportInitialize

        Public Property IsChecked As Boolean
            Get
                Return Checked
            End Get
            Set(value As Boolean)
                Checked = value
            End Set
        End Property

        Public Property ToggleState As Enumerations.ToggleState
            Get
                Return If(Checked, Enumerations.ToggleState.On, Enumerations.ToggleState.Off)
            End Get
            Set(value As Enumerations.ToggleState)
                Checked = (value = Enumerations.ToggleState.On)
            End Set
        End Property

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RadListDataItem
        Public Sub New(text As String, value As Object)
            Me.Text = text
            Me.Value = value
        End Sub

        Public Property Text As String
        Public Property Value As Object
        Public Property TextWrap As Boolean

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

    ''' <summary>
    ''' A combo box of RadListDataItem whose SelectedValue is the selected item's Value.
    ''' </summary>
    Public Class RadDropDownList
        Inherits ComboBox
        Implements ISupportInitialize

        Private ReadOnly _Root As RadElement = New RadElement().AddChildren(New RadDropDownListElement().AddChildren(
            New BorderPrimitive(), New FillPrimitive(),
            New RadElement().AddChildren(
                New RadDropDownListEditableAreaElement().AddChildren(
                    New RadDropDownTextBoxElement().AddChildren(New RadElement(), New FillPrimitive(), New BorderPrimitive())),
                New RadElement().AddChildren(New FillPrimitive(), New BorderPrimitive())),
            New RadDropDownListElement().AddChildren(New RadElement(), New FillPrimitive(),
                New RadElement().AddChildren(New RadDropDownListEditableAreaElement()))))

        Public Sub New()
            AutoCompleteSource = AutoCompleteSource.ListItems
        End Sub

        ''' <summary>
        ''' In this stub the property is read-only and gives only a selected RadListDataItem's
        ''' Value. Telerik's RadDropDownList also lets SelectedValue be set in order to select an
        ''' item.
        ''' </summary>
        Public Shadows ReadOnly Property SelectedValue As Object
            Get
                Dim item As RadListDataItem = TryCast(SelectedItem, RadListDataItem)
                Return If(item Is Nothing, Nothing, item.Value)
            End Get
        End Property

        Public Function GetChildAt(index As Integer) As RadElement
            Return _Root.GetChildAt(index)
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RadLabel
        Inherits Label
        Implements ISupportInitialize

        Public Sub New()
            AutoSize = True
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
