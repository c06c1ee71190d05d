' Stand-in for the DevExpress WinForms editors, built on the plain WinForms controls so the
' screens show and work. Only the members the program calls are here; the designer-only ones
' (StyleController, look settings) are plain properties.
Imports System.ComponentModel
Imports DevExpress.Utils
Imports DevExpress.XtraEditors.Controls
Imports DevExpress.XtraEditors.Repository

Namespace DevExpress.XtraEditors

    Public Class XtraForm
        Inherits Form
    End Class

    Public Class LabelControl
        Inherits Label
        Public Sub New()
            AutoSize = True
            Appearance = New AppearanceSettings(Me)
        End Sub
        Public ReadOnly Property Appearance As AppearanceSettings
    End Class

    Public Class SimpleButton
        Inherits Button
        Public Sub New()
            Appearance = New AppearanceSettings(Me)
        End Sub
        Public ReadOnly Property Appearance As AppearanceSettings
        Public Property StyleController As Object
    End Class

    Public Class PanelControl
        Inherits Panel
        Implements ISupportInitialize
        Public ReadOnly Property Appearance As New AppearanceSettings()
        Public ReadOnly Property LookAndFeel As New DevExpress.LookAndFeel.UserLookAndFeel()
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    ''' <summary>
    ''' A text box that raises EditValueChanging (which may cancel) and EditValueChanged whenever
    ''' its text changes, by typing or by code.
    ''' </summary>
    Public Class TextEdit
        Inherits TextBox
        Private mOldText As String = ""
        Private mReverting As Boolean

        Public Sub New()
            Properties = New RepositoryItemTextEdit(Me)
        End Sub

        Public ReadOnly Property Properties As RepositoryItemTextEdit
        Public Property StyleController As Object

        Public Event EditValueChanging(ByVal sender As Object, ByVal e As ChangingEventArgs)
        Public Event EditValueChanged As EventHandler

        Protected Overrides Sub OnTextChanged(ByVal e As EventArgs)
            MyBase.OnTextChanged(e)
            If mReverting Then Return
            ' These args carry only Cancel, unlike DevExpress, whose ChangingEventArgs also gives
            ' the OldValue and NewValue; a handler here finds the new value in Text and has no old
            ' value to read.
            Dim changing As New ChangingEventArgs()
            RaiseEvent EditValueChanging(Me, changing)
            If changing.Cancel Then
                mReverting = True
                Text = mOldText
                mReverting = False
                Return
            End If
            mOldText = Text
            RaiseEvent EditValueChanged(Me, EventArgs.Empty)
        End Sub
    End Class

    ''' <summary>A drop-down list of Properties.Items; DisableTextEditor allows picking only.</summary>
    Public Class ComboBoxEdit
        Inherits ComboBox
        Public Sub New()
            Properties = New RepositoryItemComboBox(Me)
        End Sub
        Public ReadOnly Property Properties As RepositoryItemComboBox
        Public Property StyleController As Object
    End Class

    ''' <summary>
    ''' One radio button per item of Properties.Items, side by side, showing the item's
    ''' Description. The first item is checked once items exist; picking another one (by click or
    ''' by SelectedIndex) raises SelectedIndexChanged.
    ''' </summary>
    Public Class RadioGroup
        Inherits Panel
        Private ReadOnly mButtons As New List(Of RadioButton)
        Private mIndex As Integer = -1

        Public Sub New()
            Properties = New RepositoryItemRadioGroup(Me)
        End Sub

        Public ReadOnly Property Properties As RepositoryItemRadioGroup
        Public Property StyleController As Object
        Public Event SelectedIndexChanged As EventHandler

        Public Property SelectedIndex As Integer
            Get
                Return mIndex
            End Get
            Set(ByVal value As Integer)
                If value < -1 OrElse value >= mButtons.Count Then value = -1
                If value = mIndex Then Return
                mIndex = value
                ShowChecked()
                RaiseEvent SelectedIndexChanged(Me, EventArgs.Empty)
            End Set
        End Property

        ' Makes one button per item again, after items were added or a description changed.
        Friend Sub ItemsChanged()
            For Each b In mButtons
                Controls.Remove(b)
                b.Dispose()
            Next
            mButtons.Clear()
            For i = 0 To Properties.Items.Count - 1
                Dim index As Integer = i
                Dim b As New RadioButton With {.AutoCheck = False, .Text = Properties.Items(i).Description}
                AddHandler b.Click, Sub() SelectedIndex = index
                mButtons.Add(b)
                Controls.Add(b)
            Next
            If mIndex = -1 AndAlso mButtons.Count > 0 Then mIndex = 0
            If mIndex >= mButtons.Count Then mIndex = -1
            ShowChecked()
            PerformLayout()
        End Sub

        Private Sub ShowChecked()
            For i = 0 To mButtons.Count - 1
                mButtons(i).Checked = (i = mIndex)
            Next
        End Sub

        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            MyBase.OnLayout(e)
            If mButtons.Count = 0 Then Return
            Dim w As Integer = ClientSize.Width \ mButtons.Count
            For i = 0 To mButtons.Count - 1
                mButtons(i).Bounds = New Rectangle(i * w + 4, 0, w - 4, ClientSize.Height)
            Next
        End Sub
    End Class

    ''' <summary>A progress bar; Position stays between Properties.Minimum and Maximum.</summary>
    Public Class ProgressBarControl
        Inherits ProgressBar
        Public Sub New()
            Properties = New RepositoryItemProgressBar(Me)
        End Sub
        Public ReadOnly Property Properties As RepositoryItemProgressBar
        Public Property StyleController As Object

        Public Property Position As Integer
            Get
                Return Value
            End Get
            Set(ByVal pos As Integer)
                Value = Math.Max(Minimum, Math.Min(Maximum, pos))
            End Set
        End Property
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Controls

    ''' <summary>Raised before an editor's value changes; Cancel keeps the old value.</summary>
    Public Class ChangingEventArgs
        Inherits CancelEventArgs
    End Class

    Public Enum ButtonPredefines
        Combo
    End Enum

    Public Enum TextEditStyles
        Standard
        DisableTextEditor
    End Enum

    ''' <summary>A drop-down button of a combo box; the list's own button stands for it.</summary>
    Public Class EditorButton
        ''' <summary>
        ''' The kind is ignored and nothing is kept, unlike DevExpress, where the button keeps it as
        ''' Kind; the combo box's own arrow is the only button shown.
        ''' </summary>
        Public Sub New(ByVal kind As ButtonPredefines)
        End Sub
    End Class

    ''' <summary>One choice of a RadioGroup; a new Description shows on its button.</summary>
    Public Class RadioGroupItem
        Private mDescription As String
        Friend Owner As RadioGroup

        ''' <summary>
        ''' The value is dropped and the item has no Value property, unlike DevExpress, where each
        ''' item keeps its value; callers here can go only by SelectedIndex or Description.
        ''' </summary>
        Public Sub New(ByVal value As Object, ByVal description As String)
            mDescription = description
        End Sub

        Public Property Description As String
            Get
                Return mDescription
            End Get
            Set(ByVal text As String)
                mDescription = text
                If Owner IsNot Nothing Then Owner.ItemsChanged()
            End Set
        End Property
    End Class

End Namespace

Namespace DevExpress.XtraEditors.Repository

    ''' <summary>The Properties object of an editor: its look and the settings of its kind.</summary>
    Public Class RepositoryItem
        Implements ISupportInitialize
        Public Sub New(ByVal owner As Control)
            Appearance = New AppearanceSettings(owner)
        End Sub
        Public ReadOnly Property Appearance As AppearanceSettings
        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class RepositoryItemTextEdit
        Inherits RepositoryItem
        Private ReadOnly mOwner As TextBox
        Public Sub New(ByVal owner As TextBox)
            MyBase.New(owner)
            mOwner = owner
        End Sub
        Public Property PasswordChar As Char
            Get
                Return mOwner.PasswordChar
            End Get
            Set(ByVal value As Char)
                mOwner.PasswordChar = value
            End Set
        End Property
        Public Property [ReadOnly] As Boolean
            Get
                Return mOwner.ReadOnly
            End Get
            Set(ByVal value As Boolean)
                mOwner.ReadOnly = value
            End Set
        End Property
        ''' <summary>
        ''' Only kept: setting it to False does not stop the box from taking focus, as it does in
        ''' DevExpress.
        ''' </summary>
        Public Property AllowFocused As Boolean = True
    End Class

    Public Class RepositoryItemComboBox
        Inherits RepositoryItem
        Private ReadOnly mOwner As ComboBox
        Private mStyle As TextEditStyles
        Public Sub New(ByVal owner As ComboBox)
            MyBase.New(owner)
            mOwner = owner
        End Sub
        Public ReadOnly Property AppearanceDropDown As New AppearanceSettings()
        ''' <summary>
        ''' A plain list: adding a button to it puts no button on the control, unlike the DevExpress
        ''' Buttons collection.
        ''' </summary>
        Public ReadOnly Property Buttons As New List(Of EditorButton)
        Public ReadOnly Property Items As ComboBox.ObjectCollection
            Get
                Return mOwner.Items
            End Get
        End Property
        Public Property TextEditStyle As TextEditStyles
            Get
                Return mStyle
            End Get
            Set(ByVal value As TextEditStyles)
                mStyle = value
                mOwner.DropDownStyle = If(value = TextEditStyles.DisableTextEditor, ComboBoxStyle.DropDownList, ComboBoxStyle.DropDown)
            End Set
        End Property
    End Class

    Public Class RepositoryItemRadioGroup
        Inherits RepositoryItem
        Public Sub New(ByVal owner As RadioGroup)
            MyBase.New(owner)
            Items = New RadioGroupItemCollection(owner)
        End Sub
        Public ReadOnly Property Items As RadioGroupItemCollection
    End Class

    Public Class RadioGroupItemCollection
        Private ReadOnly mOwner As RadioGroup
        Private ReadOnly mItems As New List(Of RadioGroupItem)
        Public Sub New(ByVal owner As RadioGroup)
            mOwner = owner
        End Sub
        Default Public ReadOnly Property Item(ByVal index As Integer) As RadioGroupItem
            Get
                Return mItems(index)
            End Get
        End Property
        Public ReadOnly Property Count As Integer
            Get
                Return mItems.Count
            End Get
        End Property
        Public Sub AddRange(ByVal items() As RadioGroupItem)
            For Each it In items
                it.Owner = mOwner
                mItems.Add(it)
            Next
            mOwner.ItemsChanged()
        End Sub
    End Class

    Public Class RepositoryItemProgressBar
        Inherits RepositoryItem
        Private ReadOnly mOwner As ProgressBar
        Public Sub New(ByVal owner As ProgressBar)
            MyBase.New(owner)
            mOwner = owner
        End Sub
        Public Property Minimum As Integer
            Get
                Return mOwner.Minimum
            End Get
            Set(ByVal value As Integer)
                mOwner.Minimum = value
            End Set
        End Property
        Public Property Maximum As Integer
            Get
                Return mOwner.Maximum
            End Get
            Set(ByVal value As Integer)
                mOwner.Maximum = value
            End Set
        End Property
        ''' <summary>
        ''' Both are only kept: the bar shows no text or percentage, unlike DevExpress, where
        ''' ShowTitle shows text on the bar and PercentView shows the position as a percent.
        ''' </summary>
        Public Property ShowTitle As Boolean
        Public Property PercentView As Boolean
    End Class

End Namespace
