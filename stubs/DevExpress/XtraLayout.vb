' Stand-in for the DevExpress layout control: it places each item's control at the item's
' Location and Size (the designer gives them, relative to the item's group), draws group frames
' with their captions and item captions at the left of their controls. An item or group whose
' right or bottom edge touches its group's edge grows and shrinks with the layout control. A
' collapsed group (Expanded = False) keeps its caption and hides its items' controls; the items of
' an expanded group show theirs.
Imports System.ComponentModel
Imports DevExpress.Utils

Namespace DevExpress.XtraLayout

    Public Enum SizeConstraintsType
        [Default]
        Custom
    End Enum

    Public Class BaseLayoutItem
        Inherits Component
        Implements ISupportInitialize
        Private mText As String = ""
        Friend Parent As LayoutControlGroup

        Public Property Name As String
        Public Property CustomizationFormText As String
        Public Property Location As Point
        Public Property Size As Size
        ''' <summary>
        ''' MinSize, MaxSize and SizeConstraintsType are kept only and this layout never reads them,
        ''' whereas DevExpress holds an item within MinSize and MaxSize when SizeConstraintsType is
        ''' Custom.
        ''' </summary>
        Public Property MinSize As Size
        Public Property MaxSize As Size
        Public Property SizeConstraintsType As SizeConstraintsType
        Public Property TextSize As Size
        Public Property TextVisible As Boolean = True

        Public Property Text As String
            Get
                Return mText
            End Get
            Set(ByVal value As String)
                mText = value
                Dim control As LayoutControl = Owner()
                If control IsNot Nothing Then control.Invalidate()
            End Set
        End Property

        ' The layout control whose Root this item is in, if any yet.
        Friend Overridable Function Owner() As LayoutControl
            Return If(Parent Is Nothing, Nothing, Parent.Owner())
        End Function

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class LayoutControlItem
        Inherits BaseLayoutItem
        Public Property Control As Control
        Public Property TextToControlDistance As Integer = 5
        Public Property TextLocation As Locations
        Public ReadOnly Property AppearanceItemCaption As New AppearanceSettings()
    End Class

    Public Class EmptySpaceItem
        Inherits BaseLayoutItem
        Public Property AllowHotTrack As Boolean
    End Class

    Public Class LayoutControlGroup
        Inherits BaseLayoutItem
        Private mExpanded As Boolean = True
        Private mUpdating As Integer
        Friend RootOf As LayoutControl

        Public Sub New()
            Items = New LayoutGroupItems(Me)
        End Sub

        Public ReadOnly Property Items As LayoutGroupItems
        Public Property GroupBordersVisible As Boolean = True
        Public Property EnableIndentsWithoutBorders As DefaultBoolean
        Public ReadOnly Property AppearanceGroup As New AppearanceSettings()

        Public Property Expanded As Boolean
            Get
                Return mExpanded
            End Get
            Set(ByVal value As Boolean)
                mExpanded = value
                RequestLayout()
            End Set
        End Property

        Public Sub BeginUpdate()
            mUpdating += 1
        End Sub

        Public Sub EndUpdate()
            If mUpdating > 0 Then mUpdating -= 1
            RequestLayout()
        End Sub

        Friend Overrides Function Owner() As LayoutControl
            Return If(RootOf, MyBase.Owner())
        End Function

        Private Sub RequestLayout()
            Dim group As LayoutControlGroup = Me
            Do While group IsNot Nothing
                If group.mUpdating > 0 Then Return
                group = group.Parent
            Loop
            Dim control As LayoutControl = Owner()
            If control IsNot Nothing Then control.PerformLayout()
        End Sub
    End Class

    Public Class LayoutGroupItems
        Inherits System.Collections.ObjectModel.Collection(Of BaseLayoutItem)
        Private ReadOnly mGroup As LayoutControlGroup

        Friend Sub New(ByVal group As LayoutControlGroup)
            mGroup = group
        End Sub

        Public Sub AddRange(ByVal items() As BaseLayoutItem)
            For Each it In items
                Add(it)
            Next
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As BaseLayoutItem)
            item.Parent = mGroup
            MyBase.InsertItem(index, item)
        End Sub
    End Class

    Public Class LayoutOptionsCustomizationForm
        Public Property DesignTimeCustomizationFormPositionAndSize As Rectangle
    End Class

    Public Class LayoutControl
        Inherits Panel
        Implements ISupportInitialize
        Private Const CaptionHeight As Integer = 31
        Private mRoot As LayoutControlGroup
        ' What OnPaint draws, found by the last layout: group frames and item captions.
        Private ReadOnly mFrames As New List(Of KeyValuePair(Of LayoutControlGroup, Rectangle))
        Private ReadOnly mCaptions As New List(Of KeyValuePair(Of LayoutControlItem, Rectangle))

        Public Sub New()
            DoubleBuffered = True
            ResizeRedraw = True
        End Sub

        ''' <summary>
        ''' This is kept only, and this stub offers no runtime customization of the layout, which
        ''' DevExpress offers through a context menu by default.
        ''' </summary>
        Public ReadOnly Property OptionsCustomizationForm As New LayoutOptionsCustomizationForm

        Public Property Root As LayoutControlGroup
            Get
                Return mRoot
            End Get
            Set(ByVal value As LayoutControlGroup)
                mRoot = value
                If value IsNot Nothing Then value.RootOf = Me
                PerformLayout()
            End Set
        End Property

        Protected Overrides Sub OnLayout(ByVal e As LayoutEventArgs)
            MyBase.OnLayout(e)
            If mRoot Is Nothing Then Return
            mFrames.Clear()
            mCaptions.Clear()
            PlaceGroup(mRoot, New Rectangle(Point.Empty, ClientSize), True)
            Invalidate()
        End Sub

        ' The space a group keeps around its items: the root and groups without borders keep a
        ' margin, framed groups a frame and their caption.
        Private Function Insets(ByVal group As LayoutControlGroup) As Padding
            If group Is mRoot OrElse Not group.GroupBordersVisible Then Return New Padding(10)
            Return New Padding(12, If(group.TextVisible, CaptionHeight, 12), 12, 12)
        End Function

        Private Sub PlaceGroup(ByVal group As LayoutControlGroup, ByVal bounds As Rectangle, ByVal shown As Boolean)
            If shown AndAlso group IsNot mRoot AndAlso group.GroupBordersVisible Then
                Dim frame As Rectangle = bounds
                If Not group.Expanded Then frame.Height = Math.Min(frame.Height, CaptionHeight - 4)
                mFrames.Add(New KeyValuePair(Of LayoutControlGroup, Rectangle)(group, frame))
            End If
            shown = shown AndAlso group.Expanded
            Dim pad As Padding = Insets(group)
            Dim designW As Integer = group.Size.Width - pad.Horizontal
            Dim designH As Integer = group.Size.Height - pad.Vertical
            Dim extraW As Integer = bounds.Width - group.Size.Width
            Dim extraH As Integer = bounds.Height - group.Size.Height
            For Each item In group.Items
                Dim r As New Rectangle(bounds.X + pad.Left + item.Location.X, bounds.Y + pad.Top + item.Location.Y, item.Size.Width, item.Size.Height)
                If item.Location.X + item.Size.Width >= designW Then r.Width = Math.Max(0, r.Width + extraW)
                If item.Location.Y + item.Size.Height >= designH Then r.Height = Math.Max(0, r.Height + extraH)
                If TypeOf item Is LayoutControlGroup Then
                    PlaceGroup(CType(item, LayoutControlGroup), r, shown)
                ElseIf TypeOf item Is LayoutControlItem Then
                    PlaceItem(CType(item, LayoutControlItem), r, shown)
                End If
            Next
        End Sub

        Private Sub PlaceItem(ByVal item As LayoutControlItem, ByVal r As Rectangle, ByVal shown As Boolean)
            Dim ctl As Control = item.Control
            If ctl Is Nothing Then Return
            r.Inflate(-2, -2)
            If item.TextVisible Then
                Dim caption As Rectangle
                ' Any TextLocation but Top puts the caption at the left here, while DevExpress
                ' places it at the right or the bottom for Right and Bottom.
                If item.TextLocation = Locations.Top Then
                    caption = New Rectangle(r.X, r.Y, r.Width, item.TextSize.Height)
                    r = New Rectangle(r.X, r.Y + item.TextSize.Height + item.TextToControlDistance, r.Width, r.Height - item.TextSize.Height - item.TextToControlDistance)
                Else
                    caption = New Rectangle(r.X, r.Y, item.TextSize.Width, r.Height)
                    r = New Rectangle(r.X + item.TextSize.Width + item.TextToControlDistance, r.Y, r.Width - item.TextSize.Width - item.TextToControlDistance, r.Height)
                End If
                If shown Then mCaptions.Add(New KeyValuePair(Of LayoutControlItem, Rectangle)(item, caption))
            End If
            ctl.Bounds = New Rectangle(r.X, r.Y, Math.Max(1, r.Width), Math.Max(1, r.Height))
            ' The layout decides what shows: every item of an expanded group shows its control.
            ctl.Visible = shown
        End Sub

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            For Each frame In mFrames
                Dim group As LayoutControlGroup = frame.Key
                Dim r As Rectangle = frame.Value
                e.Graphics.DrawRectangle(SystemPens.ControlDark, r.X + 2, r.Y + 2, r.Width - 5, r.Height - 5)
                If group.TextVisible Then
                    Dim text As String = If(group.Expanded, "", "+ ") & group.Text
                    Dim look As AppearanceSettings = group.AppearanceGroup
                    TextRenderer.DrawText(e.Graphics, text, If(look.Font, Font), New Point(r.X + 10, r.Y + 8),
                                          If(look.ForeColor.IsEmpty, ForeColor, look.ForeColor))
                End If
            Next
            For Each caption In mCaptions
                Dim item As LayoutControlItem = caption.Key
                If item.Control.Visible Then
                    TextRenderer.DrawText(e.Graphics, item.Text, If(item.AppearanceItemCaption.Font, Font), caption.Value, ForeColor,
                                          TextFormatFlags.VerticalCenter Or TextFormatFlags.Left Or TextFormatFlags.EndEllipsis)
                End If
            Next
        End Sub

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub
        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
