' DevExpress stand-in, not the real library.
' DevExpress.XtraLayout: LayoutControl is a Panel. When it ends loading, each LayoutControlItem's
' Control is placed in it at the item's Location/Size (inside the group's indent and the item's
' 2-pixel padding, as the designer laid them out).
Imports System.Collections.ObjectModel
Imports DevExpress.Utils

Namespace DevExpress.XtraLayout

    ''' <summary>
    ''' Places each item's control into the panel once, at EndInit, by walking Root's groups
    ''' recursively and offsetting each item by its group's location, the group's indent and a fixed
    ''' padding.
    ''' </summary>
    <ToolboxItem(False), DesignTimeVisible(False)>
    Public MustInherit Class BaseLayoutItem
        Inherits Component
        Implements ISupportInitialize

        Public Property Name As String = ""
        Public Property Text As String = ""
        Public Property Location As Point
        Public Property Size As Size
        Public Property TextVisible As Boolean = True
        Public Property TextSize As Size

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Public Class LayoutControlItem
        Inherits BaseLayoutItem

        Public Property Control As Control
    End Class

    Public Class LayoutGroupItemCollection
        Inherits RangeCollection(Of BaseLayoutItem)
    End Class

    Public Class LayoutControlGroup
        Inherits BaseLayoutItem

        Public ReadOnly Property Items As New LayoutGroupItemCollection
        Public Property GroupBordersVisible As Boolean = True
        Public Property EnableIndentsWithoutBorders As DefaultBoolean = DefaultBoolean.Default
    End Class

    Public Class LayoutControl
        Inherits Panel
        Implements ISupportInitialize

        Private Const ItemPadding As Integer = 2

        Public ReadOnly Property HiddenItems As New LayoutGroupItemCollection
        Public Property Root As LayoutControlGroup

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
            ' Arranging runs only here, so resizing the panel later moves nothing, unlike the real
            ' LayoutControl, which lays its items out again on resize.
            If Root IsNot Nothing Then Arrange(Root, Point.Empty)
        End Sub

        Private Sub Arrange(group As LayoutControlGroup, origin As Point)
            Dim indent As Padding
            If group.GroupBordersVisible Then
                indent = New Padding(5, 24, 5, 5)
            ElseIf group Is Root AndAlso group.EnableIndentsWithoutBorders <> DefaultBoolean.False Then
                indent = New Padding(10)
            End If
            Dim inner As New Point(origin.X + group.Location.X + indent.Left, origin.Y + group.Location.Y + indent.Top)
            For Each it As BaseLayoutItem In group.Items
                Dim subGroup As LayoutControlGroup = TryCast(it, LayoutControlGroup)
                If subGroup IsNot Nothing Then
                    Arrange(subGroup, inner)
                    Continue For
                End If
                Dim item As LayoutControlItem = TryCast(it, LayoutControlItem)
                If item Is Nothing OrElse item.Control Is Nothing Then Continue For
                If item.Control.Parent IsNot Me Then Controls.Add(item.Control)
                item.Control.Bounds = New Rectangle(inner.X + item.Location.X + ItemPadding, inner.Y + item.Location.Y + ItemPadding,
                                                    Math.Max(0, item.Size.Width - 2 * ItemPadding), Math.Max(0, item.Size.Height - 2 * ItemPadding))
            Next
        End Sub
    End Class

End Namespace
