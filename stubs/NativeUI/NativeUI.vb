' Stand-in for the NativeUI menu library: menus of items with badges, moved and selected with
' Up, Down and Enter read from the game, and drawn through the game's text natives.
Imports GTA
Imports GTA.Native

Namespace NativeUI

    Public Class UIMenuItem
        Public Enum BadgeStyle
            None
            Tick
        End Enum

        Public ReadOnly Property Text As String
        Public ReadOnly Property RightBadge As BadgeStyle

        ''' <summary>The description is not drawn.</summary>
        Public Sub New(ByVal text As String, ByVal description As String)
            Me.Text = text
        End Sub

        Public Sub SetRightBadge(ByVal badge As BadgeStyle)
            _RightBadge = badge
        End Sub
    End Class

    Public Class UIResRectangle
        ''' <summary>
        ''' Only a colour is kept here. NativeUI's rectangle also has a position and a size that it
        ''' draws with.
        ''' </summary>
        Public Property Color As Color
    End Class

    Public Class UIMenu
        Public Delegate Sub ItemSelectEvent(ByVal sender As UIMenu, ByVal selectedItem As UIMenuItem, ByVal index As Integer)
        Public Event OnItemSelect As ItemSelectEvent

        Public ReadOnly MenuItems As New List(Of UIMenuItem)
        Public Property Visible As Boolean
        Private CurrentSelection As Integer
        Private ReadOnly Title, Subtitle As String
        Private ReadOnly Offset As Point
        Private Banner As UIResRectangle

        Public Sub New(ByVal title As String, ByVal subtitle As String, ByVal offset As Point)
            Me.Title = title
            Me.Subtitle = subtitle
            Me.Offset = offset
        End Sub

        Public Sub SetBannerType(ByVal rectangle As UIResRectangle)
            Banner = rectangle
        End Sub

        Public Sub AddItem(ByVal item As UIMenuItem)
            MenuItems.Add(item)
        End Sub

        Public Sub RefreshIndex()
            CurrentSelection = 0
        End Sub

        ''' <summary>
        ''' No key goes back or closes a menu here, unlike NativeUI, where the back control hides
        ''' it, so a menu stays visible until the script sets Visible.
        ''' </summary>
        Friend Sub ProcessControls()
            If Game.IsKeyPressed(Keys.Up) Then CurrentSelection = (CurrentSelection + MenuItems.Count - 1) Mod MenuItems.Count
            If Game.IsKeyPressed(Keys.Down) Then CurrentSelection = (CurrentSelection + 1) Mod MenuItems.Count
            If Game.IsKeyPressed(Keys.Enter) Then RaiseEvent OnItemSelect(Me, MenuItems(CurrentSelection), CurrentSelection)
        End Sub

        ''' <summary>
        ''' The title on the banner (not drawn when the banner is transparent), the subtitle, then
        ''' one row an item, the selected one marked with "&gt;" and a ticked one with "[Tick]".
        ''' </summary>
        Friend Sub Draw()
            If Banner Is Nothing OrElse Banner.Color.A > 0 Then DrawRow(Title, 0)
            DrawRow(Subtitle, 1)
            For i = 0 To MenuItems.Count - 1
                DrawRow(If(i = CurrentSelection, "> ", "  ") & MenuItems(i).Text & If(MenuItems(i).RightBadge = UIMenuItem.BadgeStyle.None, "", " [" & MenuItems(i).RightBadge.ToString() & "]"), i + 2)
            Next
        End Sub

        Private Sub DrawRow(ByVal text As String, ByVal row As Integer)
            [Function].Call(Hash.SET_TEXT_FONT, 0)
            [Function].Call(Hash.SET_TEXT_SCALE, 0.0, 0.35)
            [Function].Call(Hash.SET_TEXT_COLOUR, 255, 255, 255, 255)
            [Function].Call(Hash._SET_TEXT_ENTRY, "STRING")
            [Function].Call(Hash._ADD_TEXT_COMPONENT_STRING, text)
            [Function].Call(Hash._DRAW_TEXT, (Offset.X + 20) / 1280, (Offset.Y + 145 + row * 38) / 720)
        End Sub
    End Class

    Public Class MenuPool
        Private ReadOnly Menus As New List(Of UIMenu)

        Public Sub Add(ByVal menu As UIMenu)
            Menus.Add(menu)
        End Sub

        Public Sub ProcessMenus()
            For Each menu In Menus.Where(Function(m) m.Visible).ToArray()
                menu.ProcessControls()
                If menu.Visible Then menu.Draw()
            Next
        End Sub
    End Class

End Namespace
