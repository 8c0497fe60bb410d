' Adds a developer menu, opened with a configurable hotkey, whose items switch on-screen debug
' overlays for the player, nearby models, the targeted entity, ped clothing and vehicle mods, plus
' a mode that deletes the targeted entity. The constructor builds the NativeUI menu and reads the
' hotkey from a cfg file. ItemSelectHandler only flips shared Boolean flags and tick badges. Every
' tick OnTick refreshes the player references, processes the menu and calls each overlay routine;
' each routine exits at once unless its flag is set. Overlays cast a ray from the gameplay camera,
' project world points to normalized screen coordinates with Convert3dTo2d, and draw text and
' lines again on every frame.
Imports GTA
Imports GTA.Math
Imports GTA.Native
Imports System.Runtime.InteropServices
Imports System.Windows.Forms
Imports System.Drawing
Imports NativeUI

''' <summary>
''' Inherits Script so the game's script host creates it and raises Tick and KeyDown. Nearly every
''' helper and field is Shared, so the overlay routines reach the flags, the menu and the player
''' references without an instance, and that state is common to the whole process.
''' </summary>
Public Class DeveloperHelper
    Inherits Script

    ''' <summary>
    ''' Win32 key poll returning a Short whose most significant bit is set while the key is held.
    ''' _iskeyPressed uses it so RemoveTargetEntity can test the Delete key from inside a tick,
    ''' independent of the KeyDown event.
    ''' </summary>
    Declare Function GetAsyncKeyState Lib "user32" (ByVal vkey As Integer) As Short

    ' Main vars
    Public Shared Player As Player
    ''' <summary>
    ''' Set in the constructor and reassigned at the start of every tick. ShowPlayerInformation
    ''' reads PlayerPed; the other overlays call Game.Player.Character directly.
    ''' </summary>
    Public Shared PlayerPed As Ped

    ' Menu vars
    Public Shared DevMenu As UIMenu
    ''' <summary>
    ''' Both are created in the constructor. OnTick calls MenuPool.ProcessMenus every frame to draw
    ''' the menu and handle its input, and OnKeyDown flips DevMenu.Visible.
    ''' </summary>
    Public Shared MenuPool As MenuPool


    Public Sub New()

        ' First values only; OnTick overwrites both on every tick, so the fields follow whichever
        ' character the player currently controls.
        Player = Game.Player
        PlayerPed = Player.Character

        ' All drawing happens from this handler, because the game's text and line draw calls last
        ' for a single frame and must be issued again each tick to stay visible.
        AddHandler Tick, AddressOf OnTick

        ' Show the menu when pressing the hotkey
        AddHandler KeyDown, AddressOf OnKeyDown

        ' Get hotkey from cfg
        My.Settings.HotKey = [Enum].Parse(GetType(Keys), CFGread.ReadCfgValue("HotKey", Application.StartupPath & "\scripts\DeveloperHelper.cfg"))
        ' Enum.Parse above turns the cfg text into a Keys member by its name, and a value that
        ' names no Keys member throws here, inside the constructor. The cfg is read again on every
        ' start, so it stays the source of the hotkey and the saved setting only mirrors it.
        My.Settings.Save()

        ' The pool owns the menu; ProcessMenus on the pool is what draws and drives DevMenu each
        ' tick.
        MenuPool = New MenuPool()
        ' Empty title and a subtitle, with the menu moved up by 107 units through the offset
        ' point.
        DevMenu = New UIMenu("", "Developer Tool", New Point(0, -107))

        Dim Rectangle = New UIResRectangle()
        Rectangle.Color = Color.FromArgb(0, 0, 0, 0)
        ' The line above is to keep the header from drawing
        DevMenu.SetBannerType(Rectangle)
        ' Add it to the menu pool
        MenuPool.Add(DevMenu)

        ' Add Menu items
        DevMenu.AddItem(New UIMenuItem("Show Player Info", "Show Player Coordinates, Street Info, Camera Coordinates"))

        ' ItemSelectHandler tells items apart by their exact text, so renaming any item here needs
        ' the same change in the handler's comparisons.
        DevMenu.AddItem(New UIMenuItem("Show Model Hashes", "Show Model Hashes nearby Player."))

        DevMenu.AddItem(New UIMenuItem("Show Target Info", "Show Target's Full Information."))

        DevMenu.AddItem(New UIMenuItem("Show Ped Clothes Info", "Show Target Ped's Full List of Clothings Information."))

        DevMenu.AddItem(New UIMenuItem("Show Vehicle Mod Info", "Show Target Vehicle's Modification Information."))

        DevMenu.AddItem(New UIMenuItem("Remove Target Entity", "Remove Target Ped, Vehicle and Object."))

        ' Added last, so it sits at index 6. Its handler clears badges on indexes 0 to 5, which
        ' are the six toggle items above in the order they are added; inserting or reordering
        ' items changes which badges it clears.
        DevMenu.AddItem(New UIMenuItem("Disable All", "Disable All Enabled Mode."))

        ' Resets the menu's selected index now that the items are in place.
        DevMenu.RefreshIndex()

        ' Set callback
        AddHandler DevMenu.OnItemSelect, AddressOf ItemSelectHandler

    End Sub

    ''' <summary>
    ''' One flag per toggle item. Only ItemSelectHandler writes them, and the matching routine reads
    ''' its flag on every tick. The flags are independent, so several overlays can run at once, each
    ''' with its own raycast.
    ''' </summary>
    Public Shared ShowModelHashes As Boolean = False
    Public Shared ShowTargetInfo As Boolean = False
    ''' <summary>
    ''' Turns on the delete mode, in which the Delete key removes the entity under the camera ray;
    ''' setting it removes nothing by itself.
    ''' </summary>
    Public Shared RemoveEntity As Boolean = False
    Public Shared ShowPlayerInfo As Boolean = False
    Public Shared ShowTargetClothesInfo As Boolean = False
    Public Shared ShowTargetVehicleModInfo As Boolean = False


    ''' <summary>
    ''' Uses the item's right badge as its on/off state: the branch is chosen by the item's text
    ''' together with whether the Tick badge is already shown, so each selection flips the badge and
    ''' the flag together. For example, the first select of "Show Target Info" turns its badge from
    ''' None to Tick and sets ShowTargetInfo to True; the next select turns both back. Text that
    ''' matches no branch changes no flag.
    ''' </summary>
    Public Sub ItemSelectHandler(sender As UIMenu, selectedItem As UIMenuItem, Index As Integer)

        If selectedItem.Text = "Show Model Hashes" AndAlso selectedItem.RightBadge <> UIMenuItem.BadgeStyle.Tick Then
            selectedItem.SetRightBadge(UIMenuItem.BadgeStyle.Tick)
            ShowModelHashes = True
        ElseIf selectedItem.Text = "Show Model Hashes" AndAlso selectedItem.RightBadge = UIMenuItem.BadgeStyle.Tick Then
            selectedItem.SetRightBadge(UIMenuItem.BadgeStyle.None)
            ShowModelHashes = False

        ElseIf selectedItem.Text = "Show Target Info" AndAlso selectedItem.RightBadge <> UIMenuItem.BadgeStyle.Tick Then
            selectedItem.SetRightBadge(UIMenuItem.BadgeStyle.Tick)
            ShowTargetInfo = True
        ElseIf selectedItem.Text = "Show Target Info" AndAlso selectedItem.RightBadge = UIMenuItem.BadgeStyle.Tick Then
            selectedItem.SetRightBadge(UIMenuItem.BadgeStyle.None)
            ShowTargetInfo = False

        ElseIf selectedItem.Text = "Remove Target Entity" AndAlso selectedItem.RightBadge <> UIMenuItem.BadgeStyle.Tick Then
            selectedItem.SetRightBadge(UIMenuItem.BadgeStyle.Tick)
            RemoveEntity = True
        ElseIf selectedItem.Text = "Remove Target Entity" AndAlso selectedItem.RightBadge = UIMenuItem.BadgeStyle.Tick Then
            selectedItem.SetRightBadge(UIMenuItem.BadgeStyle.None)
            RemoveEntity = False

        ElseIf selectedItem.Text = "Show Player Info" AndAlso selectedItem.RightBadge <> UIMenuItem.BadgeStyle.Tick Then
            selectedItem.SetRightBadge(UIMenuItem.BadgeStyle.Tick)
            ShowPlayerInfo = True
        ElseIf selectedItem.Text = "Show Player Info" AndAlso selectedItem.RightBadge = UIMenuItem.BadgeStyle.Tick Then
            selectedItem.SetRightBadge(UIMenuItem.BadgeStyle.None)
            ShowPlayerInfo = False

        ElseIf selectedItem.Text = "Show Ped Clothes Info" AndAlso selectedItem.RightBadge <> UIMenuItem.BadgeStyle.Tick Then
            selectedItem.SetRightBadge(UIMenuItem.BadgeStyle.Tick)
            ShowTargetClothesInfo = True
        ElseIf selectedItem.Text = "Show Ped Clothes Info" AndAlso selectedItem.RightBadge = UIMenuItem.BadgeStyle.Tick Then
            selectedItem.SetRightBadge(UIMenuItem.BadgeStyle.None)
            ShowTargetClothesInfo = False

        ElseIf selectedItem.Text = "Show Vehicle Mod Info" AndAlso selectedItem.RightBadge <> UIMenuItem.BadgeStyle.Tick Then
            selectedItem.SetRightBadge(UIMenuItem.BadgeStyle.Tick)
            ShowTargetVehicleModInfo = True
        ElseIf selectedItem.Text = "Show Vehicle Mod Info" AndAlso selectedItem.RightBadge = UIMenuItem.BadgeStyle.Tick Then
            selectedItem.SetRightBadge(UIMenuItem.BadgeStyle.None)
            ShowTargetVehicleModInfo = False

        ElseIf selectedItem.Text = "Disable All" Then

            ' Indexes 0 to 5 are the six toggle items in their add order from the constructor;
            ' "Disable All" itself, at index 6, never shows a badge.
            sender.MenuItems(0).SetRightBadge(UIMenuItem.BadgeStyle.None)
            sender.MenuItems(1).SetRightBadge(UIMenuItem.BadgeStyle.None)
            sender.MenuItems(2).SetRightBadge(UIMenuItem.BadgeStyle.None)
            sender.MenuItems(3).SetRightBadge(UIMenuItem.BadgeStyle.None)
            sender.MenuItems(4).SetRightBadge(UIMenuItem.BadgeStyle.None)
            sender.MenuItems(5).SetRightBadge(UIMenuItem.BadgeStyle.None)

            ' Once the flag is false, ShowModelHashesEnable takes its Else branch on the next tick
            ' and restores the alpha of the last translucent target.
            ShowModelHashes = False
            ShowTargetInfo = False
            RemoveEntity = False
            ShowPlayerInfo = False
            ShowTargetClothesInfo = False
            ShowTargetVehicleModInfo = False

        End If

        ' Runs after every branch, so any selection closes the menu, and it reopens only with the
        ' hotkey.
        sender.Visible = False
    End Sub

    ''' <summary>
    ''' Runs once per game frame. The overlays are called in a fixed order and each returns straight
    ''' away when its flag is off, so the cost of a disabled overlay is one flag test.
    ''' </summary>
    Public Sub OnTick(ByVal o As Object, ByVal e As EventArgs)
        ' Refreshed each tick so the shared fields track the controlled character, even after it
        ' changes.
        Player = Game.Player
        PlayerPed = Player.Character
        ' Must be called on every tick for the menu to be drawn and to react to input while
        ' visible.
        MenuPool.ProcessMenus()
        ' Also runs while its flag is off, because its Else branch resets the last translucent
        ' target after the overlay is turned off.
        ShowModelHashesEnable(True)
        ShowTargetInformation()
        RemoveTargetEntity()
        ShowPlayerInformation()
        ShowTargetClothesInformation()
        ShowTargetVehicleModInformation()
    End Sub

    ''' <summary>
    ''' Compares against the key parsed from the cfg in the constructor, and each press toggles the
    ''' menu between shown and hidden.
    ''' </summary>
    Public Sub OnKeyDown(ByVal o As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = My.Settings.HotKey Then DevMenu.Visible = Not DevMenu.Visible
    End Sub

    ''' <summary>
    ''' Draws screen-space text whose position is given in a 1280 by 720 layout and divided down to
    ''' the 0 to 1 range the game expects; for example Point(640, 700) becomes (0.5, 0.972). Scale
    ''' is the second argument of SET_TEXT_SCALE. Style and alignment are applied before the text
    ''' entry starts, and long text is split into pieces by PushBigString.
    ''' </summary>
    Public Shared Sub DrawText(ByVal Text As String, ByVal Position As PointF, ByVal Scale As Single, ByVal color As Color, ByVal Font As GTAFont, ByVal Alignment As GTAFontAlign, ByVal Options As GTAFontStyleOptions)

        ' The GTAFont value is passed as the game's font id, so its declaration order decides the
        ' font.
        [Function].Call(Hash.SET_TEXT_FONT, Font)
        [Function].Call(Hash.SET_TEXT_SCALE, 1.0F, Scale)
        [Function].Call(Hash.SET_TEXT_COLOUR, color.R, color.G, color.B, color.A)
        ' The enum values are None 0, DropShadow 1 and Outline 2, which share no bits, so Outline
        ' alone adds no shadow; DropShadow Or Outline is 3 and adds both calls.
        If Options.HasFlag(GTAFontStyleOptions.DropShadow) Then [Function].Call(Hash.SET_TEXT_DROP_SHADOW)
        If Options.HasFlag(GTAFontStyleOptions.Outline) Then [Function].Call(Hash.SET_TEXT_OUTLINE)
        ' Center is tested first, so a value that carries both the Center and Right bits centers
        ' the text. Left is 0 and matches neither test, leaving the game's default left alignment.
        If Alignment.HasFlag(GTAFontAlign.Center) Then
            [Function].Call(Hash.SET_TEXT_CENTRE, 1)
        ElseIf Alignment.HasFlag(GTAFontAlign.Right) Then
            [Function].Call(Hash.SET_TEXT_RIGHT_JUSTIFY, 1)
        End If
        ' The text entry must start before any component is added and _DRAW_TEXT ends it and
        ' draws, so these calls have to stay in this order.
        [Function].Call(Hash._SET_TEXT_ENTRY, "jamyfafi")
        PushBigString(Text)

        ' Division by 1280 and 720 turns layout pixels into the normalized screen fractions; a
        ' Point of (1280, 720) lands at the bottom-right corner.
        [Function].Call(Hash._DRAW_TEXT, Position.X / 1280, Position.Y / 720)

    End Sub

    ''' <summary>
    ''' Adds the text as consecutive components of at most 99 characters. For a 250-character text
    ''' SplitStringEveryNth gives lengths 99, 99 and 52, and the loop adds the substrings starting
    ''' at 0, 99 and 198, which rebuild the whole text in order.
    ''' </summary>
    Public Shared Sub PushBigString(ByVal Text As String)
        Dim TextSplitted As String() = SplitStringEveryNth(Text, 99)
        For o As Integer = 0 To TextSplitted.Length - 1
            ' The offset o * 99 lines up only because every chunk except the last is exactly 99
            ' characters long; changing the chunk size here or in the split call needs both
            ' numbers to change together.
            [Function].Call(Hash._ADD_TEXT_COMPONENT_STRING, Text.Substring(o * 99, TextSplitted(o).Length))
        Next
    End Sub

    ''' <summary>
    ''' Walks the text one character at a time, adding to the current chunk and counting. Each time
    ''' the count reaches Nth the chunk is stored and the count starts again, and any remainder is
    ''' stored at the end. Empty text gives an empty array, so PushBigString then adds no component
    ''' at all.
    ''' </summary>
    Private Shared Function SplitStringEveryNth(ByVal text As String, ByVal Nth As Integer) As String()
        Dim i As Integer = 0
        Dim currString As String = ""
        Dim ToReturn As New List(Of String)

        For charIndex As Integer = 0 To text.Length - 1
            currString = currString + text.Chars(charIndex).ToString
            i = i + 1

            ' With Nth = 99 the first chunk closes at charIndex 98, once 99 characters have been
            ' gathered.
            If charIndex <> 0 AndAlso i = Nth Then
                ToReturn.Add(currString)
                currString = ""
                i = 0
            End If
        Next

        ' Keeps the final short chunk; without it the last 52 characters of a 250-character text
        ' would be dropped.
        If currString <> "" Then
            ToReturn.Add(currString)
        End If

        Return ToReturn.ToArray()
    End Function

    ''' <summary>
    ''' Output slots shared by every Convert3dTo2d call. Each call reads both results right after
    ''' the native call fills them, so the values are copied out before the next call overwrites
    ''' them.
    ''' </summary>
    Public Shared tmpResX As New OutputArgument, tmpResY As New OutputArgument
    ''' <summary>
    ''' Projects a world point with _WORLD3D_TO_SCREEN2D and returns its normalized screen position
    ''' when the native reports success. Otherwise it returns (-1, -1); callers pass that on to the
    ''' draw calls, which puts the text outside the visible area rather than at the screen center.
    ''' </summary>
    Public Shared Function Convert3dTo2d(ByVal pos As Vector3) As Vector2
        If [Function].Call(Of Boolean)(Hash._WORLD3D_TO_SCREEN2D, pos.X, pos.Y, pos.Z, tmpResX, tmpResY) Then
            Dim result As New Vector2
            result.X = tmpResX.GetResult(Of Double)()
            result.Y = tmpResY.GetResult(Of Double)()

            Return result
        End If

        Return New Vector2(-1, -1)
    End Function

    ''' <summary>
    ''' Draws text at normalized screen coordinates, unlike DrawText, which takes 1280 by 720 layout
    ''' points. The text is added as one component under the "STRING" entry, with no 99-character
    ''' split. The defaults give white, left-aligned, shadowed text at scale 0.3 with font 0.
    ''' </summary>
    Public Shared Sub DrawTextOnEntity(
    ByVal sText As String,
    ByVal xPerc As Double,
    ByVal yPerc As Double,
     Optional ByVal col As Drawing.Color = Nothing,
     Optional ByVal centered As Boolean = False,
     Optional ByVal dropShadow As Boolean = True,
     Optional ByVal sizeCoef As Double = 0.3,
     Optional ByVal font As Short = 0
 )
        ' An omitted color arrives as the default Color value, and this comparison swaps it for
        ' white, so callers can pass Nothing for the usual color.
        If (col = Nothing) Then col = Drawing.Color.White
        [Function].Call(Hash.SET_TEXT_FONT, font)
        [Function].Call(Hash.SET_TEXT_SCALE, 0, sizeCoef)
        [Function].Call(Hash.SET_TEXT_COLOUR, col.R, col.G, col.B, col.A)
        ' The Boolean goes straight to SET_TEXT_CENTRE, so False leaves the text left-aligned at
        ' xPerc.
        [Function].Call(Hash.SET_TEXT_CENTRE, centered)
        If dropShadow Then
            ' Both branches call the native, so each call sets the shadow explicitly instead of
            ' inheriting it from an earlier call.
            [Function].Call(Hash.SET_TEXT_DROPSHADOW, 1, 1, 1, 1, 1)
        Else
            [Function].Call(Hash.SET_TEXT_DROPSHADOW, 0, 0, 0, 0, 0)
        End If
        [Function].Call(Hash.SET_TEXT_EDGE, 0, 0, 0, 0, 0)
        ' Entry, one component and the draw call must follow one another in this order for the
        ' text to appear.
        [Function].Call(Hash._SET_TEXT_ENTRY, "STRING")
        [Function].Call(Hash._ADD_TEXT_COMPONENT_STRING, sText)
        [Function].Call(Hash._DRAW_TEXT, xPerc, yPerc)
    End Sub

    ''' <summary>
    ''' A missing asset name counts as loaded, so ptfx_requestAsset asks for nothing in that case.
    ''' </summary>
    Public Shared Function ptfx_assetLoaded(ByVal sAsset As String) As Boolean
        Return (sAsset = vbNullString) OrElse [Function].Call(Of Boolean)(Hash.HAS_NAMED_PTFX_ASSET_LOADED, sAsset)
    End Function

    ''' <summary>
    ''' Requests the named particle asset only while it is not yet loaded. The load is started here
    ''' and not awaited, so an effect fired in the same tick may not show; ShowModelHashesEnable
    ''' tries again every 250 ms, and later calls find the asset loaded.
    ''' </summary>
    Public Shared Sub ptfx_requestAsset(ByVal sAsset As String)
        If ptfx_assetLoaded(sAsset) = False Then
            [Function].Call(Hash.REQUEST_NAMED_PTFX_ASSET, sAsset)
        End If
    End Sub

    ''' <summary>
    ''' Starts a one-shot particle effect on the entity. An omitted offset or rotation is the zero
    ''' Vector3 default, so the effect sits at the entity's origin with no extra rotation, and size
    ''' scales the effect.
    ''' </summary>
    Public Shared Sub ptfx_triggerOnEntity(ByVal ent As Entity, ByVal sPTFX As String, ByVal sAsset As String, Optional ByVal offset As Vector3 = Nothing, Optional ByVal rot As Vector3 = Nothing, Optional ByVal size As Double = 1.0)
        ' _SET_PTFX_ASSET_NEXT_CALL applies to the particle call that follows it, so the two calls
        ' must stay next to each other.
        If Not sAsset = vbNullString Then [Function].Call(Hash._SET_PTFX_ASSET_NEXT_CALL, sAsset)
        [Function].Call(Hash._START_PARTICLE_FX_NON_LOOPED_ON_ENTITY, sPTFX, ent, offset.X, offset.Y, offset.Z, rot.X, rot.Y, rot.Z, size, 0, 0, 0)
    End Sub

    ''' <summary>
    ''' Reports True while the key is physically held. The Short from GetAsyncKeyState is &amp;H8000
    ''' when only the down bit is set and &amp;H8001 when the low bit is set as well; both widen to
    ''' the same negative Integer values as the literals. A key that is up gives 0 or 1 and returns
    ''' False.
    ''' </summary>
    Public Shared Function _iskeyPressed(ByVal e As Keys) As Boolean
        Dim async As Integer = GetAsyncKeyState(e)
        Return (async = &H8001S OrElse async = &H8000S)
    End Function

    ''' <summary>
    ''' Declaration order gives the values 0 to 7, which DrawText passes unchanged as the game font
    ''' id; inserting or reordering members changes which font is drawn.
    ''' </summary>
    Public Enum GTAFont
        UIDefault
        Script
        TitleWSymbols
        Symbols
        Title
        Symbols2
        Title2
        Pricedown
    End Enum
    ''' <summary>
    ''' Values 0, 1 and 2, tested one by one with HasFlag in DrawText, so the two styles can be
    ''' combined with Or.
    ''' </summary>
    Public Enum GTAFontStyleOptions
        None
        DropShadow
        Outline
    End Enum
    ''' <summary>
    ''' Values 0, 1 and 2. DrawText tests Center before Right, and Left, as 0, triggers no alignment
    ''' call.
    ''' </summary>
    Public Enum GTAFontAlign
        Left
        Center
        Right
    End Enum

    ''' <summary>
    ''' Returns the enum member name matching the entity's model. Entity type 2 is looked up in
    ''' VehicleHash and type 1 in PedHash, type 3 gives the literal "NULL", and any other type, or a
    ''' hash found in neither enum, gives Nothing.
    ''' </summary>
    Public Shared Function ConvertHashToModel(Entity As Entity) As String
        Dim EntityType = [Function].Call(Of Int32)(Hash.GET_ENTITY_TYPE, Entity)
        Dim Name As String = Nothing

        If EntityType = 2 Then
            ' Names and values come back in the same order, so index i in one array pairs with
            ' index i in the other.
            Dim VehicleHashNames As Array = System.[Enum].GetNames(GetType(VehicleHash))
            Dim VehicleHashValues As Array = System.[Enum].GetValues(GetType(VehicleHash))

            ' Model.Hash is a signed Integer, and the union reads the same 32 bits back as
            ' unsigned for comparison with the enum values; for example a hash of -1 reads as
            ' 4294967295.
            Dim ModelHash As New UnionInt32
            ModelHash.IntValue = Entity.Model.Hash
            Dim TestModel As UInt32 = ModelHash.UIntValue

            ' Linear scan through every member; the first equal value wins and ends the loop.
            For i As Integer = 0 To UBound(VehicleHashValues)
                If VehicleHashValues(i) = TestModel Then
                    Name = VehicleHashNames(i)
                    Exit For
                End If
            Next
        ElseIf EntityType = 1 Then
            Dim PedHashNames As Array = System.[Enum].GetNames(GetType(PedHash))
            Dim PedHashValues As Array = System.[Enum].GetValues(GetType(PedHash))

            Dim ModelHash As New UnionInt32
            ModelHash.IntValue = Entity.Model.Hash
            Dim TestModel As UInt32 = ModelHash.UIntValue

            For i As Integer = 0 To UBound(PedHashValues)
                If PedHashValues(i) = TestModel Then
                    Name = PedHashNames(i)
                    Exit For
                End If
            Next
        ElseIf EntityType = 3 Then
            ' For this entity type no enum lookup is done, so a literal string is returned.
            Name = "NULL"
        End If

        Return Name
    End Function

    ''' <summary>
    ''' Draws the model-hash overlay while ShowModelHashes is set: a crosshair, a hash and model
    ''' label over each on-screen entity within 50 units of the player, and a marked, translucent
    ''' entity under the camera ray with a throttled particle effect. When the flag is off, it only
    ''' restores the last translucent target. Every failure inside the overlay is caught and the
    ''' frame is skipped.
    ''' </summary>
    Public Shared Sub ShowModelHashesEnable(ByVal bDontDuplicate As Boolean)
        If ShowModelHashes = True Then
            Try
                Dim cam_position As Vector3 = GameplayCamera.Position
                ' Point 50 units along the camera direction; it places the crosshair and is also
                ' the end of the raycast below.
                Dim cam_final_pos As Vector3 = GameplayCamera.Position + (GameplayCamera.Direction * 50)

                Dim coordScreen = Convert3dTo2d(cam_final_pos)
                Dim size As Double = 1

                ' The crosshair is drawn at the projected far point, so it sits where the ray is
                ' aimed even when that point is off screen and Convert3dTo2d returns (-1, -1).
                DrawTextOnEntity("+", coordScreen.X, coordScreen.Y, Nothing, False, True, 0.5)

                ' The radius is measured from the player's position, while label sizes below use
                ' the distance to the camera.
                For Each entity As Entity In World.GetNearbyEntities(Game.Player.Character.Position, 50)

                    ' Caught per entity, so an error on one entity skips only that label and the
                    ' loop moves on to the rest.
                    Try
                        If (entity.IsOnScreen = True) Then
                            ' Distance is capped at 15 and mapped to a factor of 1.1 - d / 20,
                            ' then halved for the text scale: at 0 units the scale is 0.55, at 10
                            ' units it is 0.3, and at 15 or more it is 0.175.
                            size = System.Math.Min(15.0F, entity.Position.DistanceTo(cam_position))
                            size = 1.1 - size / 20
                            ' Every on-screen entity in range gets its alpha reset on each pass,
                            ' before the raycast makes the current target translucent again in the
                            ' same tick.
                            entity.ResetAlpha()
                            ' The label is anchored 0.53 units above the entity's origin, the same
                            ' height the target label below uses.
                            coordScreen = Convert3dTo2d(entity.Position + Vector3.WorldUp * 0.53)
                            DrawTextOnEntity("Hash: " & entity.Model.Hash & " Model: " & ConvertHashToModel(entity), coordScreen.X, coordScreen.Y, Color.Yellow, True, True, 0.5 * size)
                        End If
                    Catch ex As Exception
                    End Try

                Next

                ' The player's own ped is excluded from the ray, so standing in front of the
                ' camera never makes the player the target.
                Dim result = World.Raycast(cam_position, cam_final_pos, IntersectOptions.Everything, Game.Player.Character)
                If (result.DitHitEntity = True) Then


                    ' Draws "V" markers 0, 0.13, 0.26 and 0.39 units above the target's origin;
                    ' the next step, 0.52, passes 0.45 and ends the loop.
                    For i As Double = 0.0 To 0.45 Step 0.13
                        coordScreen = Convert3dTo2d(result.HitEntity.Position + Vector3.WorldUp * i)
                        DrawTextOnEntity("V", coordScreen.X, coordScreen.Y, Color.Yellow, False, True, 0.5)
                    Next

                    coordScreen = Convert3dTo2d(result.HitEntity.Position + Vector3.WorldUp * 0.53)
                    ' The vertical shift of 0.1 is in normalized screen units, a tenth of the
                    ' screen height below the projected point. The distance shown is measured from
                    ' the player, not the camera.
                    DrawTextOnEntity(result.HitEntity.Model.Hash & "   Distance: " & result.HitEntity.Position.DistanceTo(Game.Player.Character.Position), coordScreen.X, coordScreen.Y + 0.1, Color.White, True, True, 0.5)

                    ' Fires at most once per 250 ms: with the last trigger at t, a tick at t + 200
                    ' ms does nothing and one at t + 260 ms fires and stores the new time.
                    If Now.Subtract(timerTriggerFXHashFromTarget).TotalMilliseconds > 250 Then
                        timerTriggerFXHashFromTarget = Now

                        If Not ptfx_assetLoaded("scr_rcbarry1") Then
                            ptfx_requestAsset("scr_rcbarry1")
                        End If
                        ' Effect size is 0.2 times the length of the model's dimension vector,
                        ' with 0.1 as the lower bound; a model 5 units across gives 1.0, and one
                        ' 0.3 units across gives 0.06, raised to 0.1.
                        ptfx_triggerOnEntity(result.HitEntity, "scr_alien_teleport", "scr_rcbarry1", Vector3.Zero(), Vector3.Zero(), System.Math.Max(0.1, 0.2 * result.HitEntity.Model.GetDimensions().Length()))
                    End If

                    ' Stays at 200 until the ResetAlpha pass above reaches this entity in a later
                    ' frame, or until the overlay is turned off.
                    result.HitEntity.Alpha = 200
                    ' Remembered so the Else branch can restore this entity's alpha once the
                    ' overlay is switched off.
                    TranslucentTarget = result.HitEntity


                End If

            Catch ex As Exception

            End Try
        ElseIf TranslucentTarget IsNot Nothing Then
            ' The ResetAlpha pass stops with the overlay, so the last target is reset here.
            TranslucentTarget.ResetAlpha()
            ' Cleared so the reset runs only once after the overlay is turned off.
            TranslucentTarget = Nothing
        End If
    End Sub

    ''' <summary>
    ''' The last target made translucent, reset once the overlay is turned off.
    ''' </summary>
    Public Shared TranslucentTarget As Entity

    ''' <summary>
    ''' Time of the last particle trigger, shared across ticks; it starts at class load, so the
    ''' first trigger waits until 250 ms have passed since then.
    ''' </summary>
    Public Shared timerTriggerFXHashFromTarget As Date = Now


    ''' <summary>
    ''' Any exception from the native call, such as an entity that can no longer be passed in, is
    ''' reported as not existing, so callers can use this as a plain guard.
    ''' </summary>
    Public Shared Function Exists(ByVal e As Entity) As Boolean
        Try
            Return [Function].Call(Of Boolean)(Hash.DOES_ENTITY_EXIST, e)
        Catch ex As Exception
        End Try

        Return False
    End Function

    ''' <summary>
    ''' Projects a world position to the screen, adds a 2D shift in normalized units and draws the
    ''' text there. For example a point projecting to (0.5, 0.5) with offset (0, 0.04) is drawn at
    ''' (0.5, 0.54). An omitted offset is the zero vector and an omitted color becomes white.
    ''' </summary>
    Public Shared Sub Draw3DText(ByVal sText As String, ByVal pos As Vector3, Optional ByVal pos2dOffset As Vector2 = Nothing, Optional ByVal aColor As Color = Nothing, Optional ByVal bCentered As Boolean = True, Optional ByVal bDropShadow As Boolean = True, Optional ByVal sizeCoef As Double = 0.3, Optional ByVal font As Integer = 0)
        ' When the point is off screen the projection is (-1, -1), and small offsets keep the text
        ' outside the visible area.
        Dim coordScreen As Vector2 = Convert3dTo2d(pos) + pos2dOffset
        If (aColor = Nothing) Then aColor = Drawing.Color.White
        DrawTextOnEntity(sText, coordScreen.X, coordScreen.Y, aColor, bCentered, bDropShadow, sizeCoef, font)
    End Sub

    ''' <summary>
    ''' Direct game check of the entity type, used to choose the label and box size in the target
    ''' overlays.
    ''' </summary>
    Public Shared Function IsPed(ByVal e As Entity) As Boolean
        Return [Function].Call(Of Boolean)(Hash.IS_ENTITY_A_PED, e)
    End Function

    Public Shared Function IsVehicle(ByVal e As Entity) As Boolean
        Return [Function].Call(Of Boolean)(Hash.IS_ENTITY_A_VEHICLE, e)
    End Function

    ''' <summary>
    ''' Draws one world-space line for the current frame, in opaque white by default; the box
    ''' routines call it every tick to keep the box visible.
    ''' </summary>
    Public Shared Sub Draw3DLine(ByVal iniPos As Vector3, ByVal finPos As Vector3, Optional ByVal col_r As Byte = 255, Optional ByVal col_g As Byte = 255, Optional ByVal col_b As Byte = 255, Optional ByVal col_a As Byte = 255)
        [Function].Call(Hash.DRAW_LINE, iniPos.X, iniPos.Y, iniPos.Z, finPos.X, finPos.Y, finPos.Z, col_r, col_g, col_b, col_a)
    End Sub

    ''' <summary>
    ''' Distance in the horizontal plane only: (0, 0, 10) and (3, 4, 0) are 5 apart here, where the
    ''' 3D distance would be about 11.2.
    ''' </summary>
    Public Shared Function GetDistance2D(ByVal pos1 As Vector3, ByVal pos2 As Vector3) As Double
        Dim pPos1 As Vector3 = pos1
        Dim pPos2 As Vector3 = pos2
        ' Vector3 is a structure, so these assignments change local copies and the caller's
        ' positions keep their height.
        pPos1.Z = 0
        pPos2.Z = 0

        Return World.GetDistance(pPos1, pPos2)
    End Function


    ''' <summary>
    ''' While ShowTargetInfo is set, casts a 100-unit ray from the gameplay camera and labels what
    ''' it hits. For an entity it draws type, model hash and distances, plus a wireframe box that
    ''' turns with the entity; for the map it draws only the hit-point lines. This ray does not
    ''' exclude the player, so the player's own ped can be the target.
    ''' </summary>
    Public Shared Sub ShowTargetInformation()
        If ShowTargetInfo = True Then
            Dim targetPos As RaycastResult = World.Raycast(GameplayCamera.Position, (GameplayCamera.Position + GameplayCamera.Direction * 100), IntersectOptions.Everything)

            ' When the ray hits nothing, only the crosshair drawn at the end of the routine
            ' appears.
            If (targetPos.DitHitAnything) Then


                Dim PosOffset2d As Vector2
                Dim tmp As Double = 0
                Dim tmpText As String

                ' Exists guards against a hit entity that is no longer valid; such a hit falls to
                ' the "Other/Map" branch.
                If (targetPos.DitHitEntity = True AndAlso Exists(targetPos.HitEntity)) Then

                    ' Marker one unit straight above the entity's origin.
                    Draw3DText("+", targetPos.HitEntity.Position + Vector3.WorldUp, Nothing, Color.White, True, True, 0.5)

                    Dim resizeCoef As Double = 1

                    ' Peds and vehicles use a coefficient of 0.5, which makes the box match the
                    ' model's dimensions; other entities keep 1, so their box is twice the model's
                    ' size on each axis.
                    If IsPed(targetPos.HitEntity) Then
                        PosOffset2d = New Vector2(0, 0.02)
                        Draw3DText("Ped", targetPos.HitCoords, PosOffset2d)
                        resizeCoef = 0.5
                    ElseIf IsVehicle(targetPos.HitEntity) Then
                        PosOffset2d = New Vector2(0, 0.02)
                        Draw3DText("Vehicle", targetPos.HitCoords, PosOffset2d)
                        resizeCoef = 0.5
                    Else
                        PosOffset2d = New Vector2(0, 0.02)
                        Draw3DText("Other/Prop", targetPos.HitCoords, PosOffset2d)
                    End If

                    ' Labels are stacked downward from the hit point in steps of 0.02 of the
                    ' screen height, from 0.02 to 0.1.
                    tmpText = "Model Hash: " & targetPos.HitEntity.Model.Hash
                    PosOffset2d = New Vector2(0, 0.04)
                    Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                    tmpText = "Entity Pos: " & targetPos.HitEntity.Position.ToString()
                    PosOffset2d = New Vector2(0, 0.06)
                    Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                    tmpText = "Entity Dist to player: " & targetPos.HitEntity.Position.DistanceTo(Game.Player.Character.Position)
                    PosOffset2d = New Vector2(0, 0.08)
                    Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                    tmpText = "Entity 2D Dist to player: " & GetDistance2D(targetPos.HitEntity.Position, Game.Player.Character.Position)
                    PosOffset2d = New Vector2(0, 0.1)
                    Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                    ' Pushes the hit-point lines below the entity block that ends at 0.1; on a map
                    ' hit tmp stays 0 and those lines start at 0.04, just under "Other/Map".
                    tmp = 0.1

                    ' Normalizing and then scaling by the original length gives back the dimension
                    ' vector, so vEntBB is just the dimensions times resizeCoef. For dimensions
                    ' (2, 4, 1.5) and a coefficient of 0.5 it is (1, 2, 0.75).
                    Dim vNormal As Vector3 = Vector3.Normalize(targetPos.HitEntity.Model.GetDimensions())
                    Dim vEntBB As Vector3 = vNormal * (targetPos.HitEntity.Model.GetDimensions().Length() * resizeCoef)

                    ' Each of the six vectors is a unit axis scaled by half the box size on that
                    ' axis. A corner adds one vertical, one side and one depth vector, and
                    ' GetOffsetInWorldCoords reads that sum in the entity's own frame, so the box
                    ' turns with the entity.
                    Dim vEntRelTopH As Vector3 = Vector3.RelativeTop * vEntBB.Z
                    Dim vEntRelBottomH As Vector3 = Vector3.RelativeBottom * vEntBB.Z
                    Dim vEntRelLeft As Vector3 = Vector3.RelativeLeft * vEntBB.X
                    Dim vEntRelRight As Vector3 = Vector3.RelativeRight * vEntBB.X
                    Dim vEntRelFront As Vector3 = Vector3.RelativeFront * vEntBB.Y
                    Dim vEntRelBack As Vector3 = Vector3.RelativeBack * vEntBB.Y


                    'FRONT
                    Dim _start As Vector3 = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelLeft + vEntRelFront)
                    Dim _end As Vector3 = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelRight + vEntRelFront)
                    ' The next twelve lines trace the box: four edges of the front face, four of
                    ' the back face, then four joining front to back.
                    Draw3DLine(_start, _end, 255, 255, 255, 255)

                    _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelRight + vEntRelFront)
                    _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelRight + vEntRelFront)
                    Draw3DLine(_start, _end, 255, 255, 255, 255)

                    _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelRight + vEntRelFront)
                    _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelLeft + vEntRelFront)
                    Draw3DLine(_start, _end, 255, 255, 255, 255)

                    _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelLeft + vEntRelFront)
                    _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelLeft + vEntRelFront)
                    Draw3DLine(_start, _end, 255, 255, 255, 255)

                    'BACK
                    _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelLeft + vEntRelBack)
                    _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelRight + vEntRelBack)
                    Draw3DLine(_start, _end, 255, 255, 255, 255)

                    _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelRight + vEntRelBack)
                    _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelRight + vEntRelBack)
                    Draw3DLine(_start, _end, 255, 255, 255, 255)

                    _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelRight + vEntRelBack)
                    _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelLeft + vEntRelBack)
                    Draw3DLine(_start, _end, 255, 255, 255, 255)

                    _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelLeft + vEntRelBack)
                    _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelLeft + vEntRelBack)
                    Draw3DLine(_start, _end, 255, 255, 255, 255)

                    'SIDES
                    _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelLeft + vEntRelFront)
                    _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelLeft + vEntRelBack)
                    Draw3DLine(_start, _end, 255, 255, 255, 255)

                    _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelRight + vEntRelFront)
                    _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelRight + vEntRelBack)
                    Draw3DLine(_start, _end, 255, 255, 255, 255)

                    _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelLeft + vEntRelFront)
                    _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelLeft + vEntRelBack)
                    Draw3DLine(_start, _end, 255, 255, 255, 255)

                    _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelRight + vEntRelFront)
                    _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelRight + vEntRelBack)
                    Draw3DLine(_start, _end, 255, 255, 255, 255)

                    ' Eight more lines join the entity's origin to each box corner.
                    Draw3DLine(targetPos.HitEntity.Position, targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelRight + vEntRelFront), 255, 255, 255, 255)
                    Draw3DLine(targetPos.HitEntity.Position, targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelLeft + vEntRelFront), 255, 255, 255, 255)
                    Draw3DLine(targetPos.HitEntity.Position, targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelRight + vEntRelBack), 255, 255, 255, 255)
                    Draw3DLine(targetPos.HitEntity.Position, targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelLeft + vEntRelBack), 255, 255, 255, 255)

                    Draw3DLine(targetPos.HitEntity.Position, targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelRight + vEntRelFront), 255, 255, 255, 255)
                    Draw3DLine(targetPos.HitEntity.Position, targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelLeft + vEntRelFront), 255, 255, 255, 255)
                    Draw3DLine(targetPos.HitEntity.Position, targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelRight + vEntRelBack), 255, 255, 255, 255)
                    Draw3DLine(targetPos.HitEntity.Position, targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelLeft + vEntRelBack), 255, 255, 255, 255)


                Else
                    PosOffset2d = New Vector2(0, 0.02)
                    Draw3DText("Other/Map", targetPos.HitCoords, PosOffset2d)
                End If

                ' Drawn for both entity and map hits, below any entity labels.
                tmpText = "Hit coord. Pos: " & targetPos.HitCoords.ToString()
                PosOffset2d = New Vector2(0, 0.04 + tmp)
                Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                tmpText = "Hit coord. Dist to player: " & targetPos.HitCoords.DistanceTo(Game.Player.Character.Position)
                PosOffset2d = New Vector2(0, 0.06 + tmp)
                Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                tmpText = "Hit coord. 2D Dist to player: " & GetDistance2D(targetPos.HitCoords, Game.Player.Character.Position)
                PosOffset2d = New Vector2(0, 0.08 + tmp)
                Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

            End If

            ' Small crosshair one unit in front of the camera, drawn on every tick while the flag
            ' is on, whether or not the ray hit.
            Draw3DText("+", GameplayCamera.Position + GameplayCamera.Direction, Nothing, Color.White, True, True, 0.3)


        End If
    End Sub

    ''' <summary>
    ''' While RemoveEntity is set, shows an instruction line, marks the entity under a 100-unit
    ''' camera ray and deletes it while the Delete key is held. The key is polled on every tick
    ''' rather than taken from KeyDown.
    ''' </summary>
    Public Shared Sub RemoveTargetEntity()
        If RemoveEntity = True Then
            ' The point (640, 700) in DrawText's 1280 by 720 layout is centered near the bottom of
            ' the screen.
            DrawText("Select an Object/a Vehicle/a Ped and Press Delete to Remove.", New Point(640, 700), 0.5F, Color.Red, DeveloperHelper.GTAFont.UIDefault, DeveloperHelper.GTAFontAlign.Center, DeveloperHelper.GTAFontStyleOptions.Outline)

            ' The player's ped is excluded from the ray so the player cannot mark and delete their
            ' own character.
            Dim targetPos As RaycastResult = World.Raycast(GameplayCamera.Position, (GameplayCamera.Position + GameplayCamera.Direction * 100), IntersectOptions.Everything, Game.Player.Character)

            If (targetPos.DitHitEntity = True) Then
                Dim entTarget = targetPos.HitEntity

                ' No offset, and an empty color that Draw3DText turns into white.
                Draw3DText("Target to Remove", entTarget.Position + Vector3.WorldUp * 1.5, Nothing, Nothing, True, True, 0.5)

                ' Vertical line from 0.1 to 1.4 units above the target's origin, ending just under
                ' the label at 1.5.
                Draw3DLine(entTarget.Position + Vector3.WorldUp * 0.1, entTarget.Position + Vector3.WorldUp * 1.4)

                ' Checked on every tick, so holding Delete keeps removing whatever the ray hits,
                ' one entity per pass.
                If _iskeyPressed(Keys.Delete) Then
                    DrawText("Removing...", New Point(640, 700), 0.3F, Color.Red, DeveloperHelper.GTAFont.UIDefault, DeveloperHelper.GTAFontAlign.Center, DeveloperHelper.GTAFontStyleOptions.Outline)
                    ' Script.Wait pauses this script for 100 ms before the delete and 200 ms after
                    ' it, so a held key removes at most one entity in each pass of roughly 300 ms.
                    Script.Wait(100)
                    entTarget.Delete()
                    Script.Wait(200)

                End If


            End If
        End If
    End Sub


    ''' <summary>
    ''' While ShowPlayerInfo is set, draws three right-justified lines ending at x = 640: player
    ''' position and heading, camera position and rotation, and zone and street names. An exception
    ''' from any call skips the rest of that frame's lines.
    ''' </summary>
    Public Shared Sub ShowPlayerInformation()
        If ShowPlayerInfo = True Then
            Try
                ' The zone name comes from the game for the player's current coordinates; the
                ' street name is read from World on the third line.
                Dim zoneName As String = [Function].Call(Of String)(Hash.GET_NAME_OF_ZONE, PlayerPed.Position.X, PlayerPed.Position.Y, PlayerPed.Position.Z)
                DrawText("Player Position X: " & PlayerPed.Position.X & "    Player Position Y: " & PlayerPed.Position.Y & "    Player Position Z: " & PlayerPed.Position.Z & "    Player Heading: " & PlayerPed.Heading, New Point(640, 645), 0.4F, Color.White, DeveloperHelper.GTAFont.UIDefault, DeveloperHelper.GTAFontAlign.Right, DeveloperHelper.GTAFontStyleOptions.Outline)
                ' The ~n~ token breaks this text onto a second line, which is why the next line
                ' starts lower, at 700.
                DrawText("Camera Position X: " & GameplayCamera.Position.X & "    Camera Position Y: " & GameplayCamera.Position.Y & "    Camera Position Z: " & GameplayCamera.Position.Z & "~n~ Camera Rotation X: " & GameplayCamera.Rotation.X & "    Camera Rotation Y: " & GameplayCamera.Rotation.Y & "    Camera Rotation Z: " & GameplayCamera.Rotation.Z, New Point(640, 663), 0.4F, Color.White, DeveloperHelper.GTAFont.UIDefault, DeveloperHelper.GTAFontAlign.Right, DeveloperHelper.GTAFontStyleOptions.Outline)
                DrawText("Zone Name: " & zoneName & "    Street Name: " & World.GetStreetName(PlayerPed.Position), New Point(640, 700), 0.4F, Color.White, DeveloperHelper.GTAFont.UIDefault, DeveloperHelper.GTAFontAlign.Right, DeveloperHelper.GTAFontStyleOptions.Outline)
            Catch ex As Exception
            End Try
        End If
    End Sub

    ''' <summary>
    ''' While ShowTargetClothesInfo is set, casts a 100-unit camera ray. For a ped it lists the
    ''' drawable and texture of all twelve body components and the index and texture of three props,
    ''' and draws the same wireframe box as ShowTargetInformation. Any other entity gets only the
    ''' "+" marker.
    ''' </summary>
    Public Shared Sub ShowTargetClothesInformation()
        If ShowTargetClothesInfo = True Then
            Dim targetPos As RaycastResult = World.Raycast(GameplayCamera.Position, (GameplayCamera.Position + GameplayCamera.Direction * 100), IntersectOptions.Everything)

            If (targetPos.DitHitAnything) Then


                Dim PosOffset2d As Vector2

                If (targetPos.DitHitEntity = True AndAlso Exists(targetPos.HitEntity)) Then

                    Draw3DText("+", targetPos.HitEntity.Position + Vector3.WorldUp, Nothing, Color.White, True, True, 0.5)

                    Dim resizeCoef As Double = 1

                    ' Only peds get the model name, the clothing list and the box, with the
                    ' coefficient set to 0.5.
                    If IsPed(targetPos.HitEntity) Then

                        PosOffset2d = New Vector2(0, 0.02)
                        ' ConvertHashToModel gives the PedHash member name here, or Nothing when
                        ' the model is not in that enum.
                        Draw3DText(ConvertHashToModel(targetPos.HitEntity), targetPos.HitCoords, PosOffset2d)
                        resizeCoef = 0.5

                        ' Each PedComponentsVars value, 0 to 11, is passed as the component id;
                        ' the first twelve queries read the drawable index and the next twelve
                        ' read the texture index of the same components.
                        Dim face As Integer = [Function].Call(Of Integer)(Hash.GET_PED_DRAWABLE_VARIATION, targetPos.HitEntity, PedComponentsVars.COMPONET_FACE)
                        Dim head As Integer = [Function].Call(Of Integer)(Hash.GET_PED_DRAWABLE_VARIATION, targetPos.HitEntity, PedComponentsVars.COMPONET_HEAD)
                        Dim hair As Integer = [Function].Call(Of Integer)(Hash.GET_PED_DRAWABLE_VARIATION, targetPos.HitEntity, PedComponentsVars.COMPONET_HAIR)
                        Dim torso As Integer = [Function].Call(Of Integer)(Hash.GET_PED_DRAWABLE_VARIATION, targetPos.HitEntity, PedComponentsVars.COMPONET_TORSO)
                        Dim legs As Integer = [Function].Call(Of Integer)(Hash.GET_PED_DRAWABLE_VARIATION, targetPos.HitEntity, PedComponentsVars.COMPONET_LEGS)
                        Dim hands As Integer = [Function].Call(Of Integer)(Hash.GET_PED_DRAWABLE_VARIATION, targetPos.HitEntity, PedComponentsVars.COMPONET_HANDS)
                        Dim feet As Integer = [Function].Call(Of Integer)(Hash.GET_PED_DRAWABLE_VARIATION, targetPos.HitEntity, PedComponentsVars.COMPONET_FEET)
                        Dim eyes As Integer = [Function].Call(Of Integer)(Hash.GET_PED_DRAWABLE_VARIATION, targetPos.HitEntity, PedComponentsVars.COMPONET_EYES)
                        Dim acce As Integer = [Function].Call(Of Integer)(Hash.GET_PED_DRAWABLE_VARIATION, targetPos.HitEntity, PedComponentsVars.COMPONET_ACCESSORIES)
                        Dim task As Integer = [Function].Call(Of Integer)(Hash.GET_PED_DRAWABLE_VARIATION, targetPos.HitEntity, PedComponentsVars.COMPONET_TASKS)
                        Dim textures As Integer = [Function].Call(Of Integer)(Hash.GET_PED_DRAWABLE_VARIATION, targetPos.HitEntity, PedComponentsVars.COMPONET_TEXTURES)
                        Dim torso2 As Integer = [Function].Call(Of Integer)(Hash.GET_PED_DRAWABLE_VARIATION, targetPos.HitEntity, PedComponentsVars.COMPONET_TORSO2)

                        Dim faceTexture As Integer = [Function].Call(Of Integer)(Hash.GET_PED_TEXTURE_VARIATION, targetPos.HitEntity, PedComponentsVars.COMPONET_FACE)
                        Dim headTexture As Integer = [Function].Call(Of Integer)(Hash.GET_PED_TEXTURE_VARIATION, targetPos.HitEntity, PedComponentsVars.COMPONET_HEAD)
                        Dim hairTexture As Integer = [Function].Call(Of Integer)(Hash.GET_PED_TEXTURE_VARIATION, targetPos.HitEntity, PedComponentsVars.COMPONET_HAIR)
                        Dim torsoTexture As Integer = [Function].Call(Of Integer)(Hash.GET_PED_TEXTURE_VARIATION, targetPos.HitEntity, PedComponentsVars.COMPONET_TORSO)
                        Dim legsTexture As Integer = [Function].Call(Of Integer)(Hash.GET_PED_TEXTURE_VARIATION, targetPos.HitEntity, PedComponentsVars.COMPONET_LEGS)
                        Dim handsTexture As Integer = [Function].Call(Of Integer)(Hash.GET_PED_TEXTURE_VARIATION, targetPos.HitEntity, PedComponentsVars.COMPONET_HANDS)
                        Dim feetTexture As Integer = [Function].Call(Of Integer)(Hash.GET_PED_TEXTURE_VARIATION, targetPos.HitEntity, PedComponentsVars.COMPONET_FEET)
                        Dim eyesTexture As Integer = [Function].Call(Of Integer)(Hash.GET_PED_TEXTURE_VARIATION, targetPos.HitEntity, PedComponentsVars.COMPONET_EYES)
                        Dim acceTexture As Integer = [Function].Call(Of Integer)(Hash.GET_PED_TEXTURE_VARIATION, targetPos.HitEntity, PedComponentsVars.COMPONET_ACCESSORIES)
                        Dim taskTexture As Integer = [Function].Call(Of Integer)(Hash.GET_PED_TEXTURE_VARIATION, targetPos.HitEntity, PedComponentsVars.COMPONET_TASKS)
                        Dim texturesTexture As Integer = [Function].Call(Of Integer)(Hash.GET_PED_TEXTURE_VARIATION, targetPos.HitEntity, PedComponentsVars.COMPONET_TEXTURES)
                        Dim torso2Texture As Integer = [Function].Call(Of Integer)(Hash.GET_PED_TEXTURE_VARIATION, targetPos.HitEntity, PedComponentsVars.COMPONET_TORSO2)

                        ' Prop slots 0 to 2 come from PedPropsVars, read the same way: the index,
                        ' then the texture.
                        Dim hats As Integer = [Function].Call(Of Integer)(Hash.GET_PED_PROP_INDEX, targetPos.HitEntity, PedPropsVars.PROP_HATS)
                        Dim glasses As Integer = [Function].Call(Of Integer)(Hash.GET_PED_PROP_INDEX, targetPos.HitEntity, PedPropsVars.PROP_GLASSES)
                        Dim ears As Integer = [Function].Call(Of Integer)(Hash.GET_PED_PROP_INDEX, targetPos.HitEntity, PedPropsVars.PROP_EARS)

                        Dim hatsTexture As Integer = [Function].Call(Of Integer)(Hash.GET_PED_PROP_TEXTURE_INDEX, targetPos.HitEntity, PedPropsVars.PROP_HATS)
                        Dim glassesTexture As Integer = [Function].Call(Of Integer)(Hash.GET_PED_PROP_TEXTURE_INDEX, targetPos.HitEntity, PedPropsVars.PROP_GLASSES)
                        Dim earsTexture As Integer = [Function].Call(Of Integer)(Hash.GET_PED_PROP_TEXTURE_INDEX, targetPos.HitEntity, PedPropsVars.PROP_EARS)


                        ' Every line reads "name: component id, drawable, texture", with the id
                        ' written into the text by hand to match the enum value; for example
                        ' "Hair: 2,4,1" means component 2 uses drawable 4 with texture 1.
                        Dim tmpText = "Face: 0, " & face & "," & faceTexture
                        PosOffset2d = New Vector2(0, 0.04)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "Head: 1," & head & "," & headTexture
                        PosOffset2d = New Vector2(0, 0.06)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "Hair: 2," & hair & "," & hairTexture
                        PosOffset2d = New Vector2(0, 0.08)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "Torso: 3," & torso & "," & torsoTexture
                        PosOffset2d = New Vector2(0, 0.1)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "Legs: 4," & legs & "," & legsTexture
                        PosOffset2d = New Vector2(0, 0.12)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "Hands: 5," & hands & "," & handsTexture
                        PosOffset2d = New Vector2(0, 0.14)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "Feet: 6," & feet & "," & feetTexture
                        PosOffset2d = New Vector2(0, 0.16)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "Eyes: 7," & eyes & "," & eyesTexture
                        PosOffset2d = New Vector2(0, 0.18)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "Accessories: 8," & acce & "," & acceTexture
                        PosOffset2d = New Vector2(0, 0.2)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "Task: 9," & task & "," & taskTexture
                        PosOffset2d = New Vector2(0, 0.22)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "Textures: 10," & textures & "," & texturesTexture
                        PosOffset2d = New Vector2(0, 0.24)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "Torso2: 11," & torso2 & "," & torso2Texture
                        PosOffset2d = New Vector2(0, 0.26)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        ' Prop lines follow the same layout, with the prop slot id first, and
                        ' continue the 0.02 spacing down to 0.32.
                        tmpText = "Hats: 0," & hats & "," & hatsTexture
                        PosOffset2d = New Vector2(0, 0.28)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "Glasses: 1," & glasses & "," & glassesTexture
                        PosOffset2d = New Vector2(0, 0.3)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "Earrings: 2," & ears & "," & earsTexture
                        PosOffset2d = New Vector2(0, 0.32)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        ' Same box as in ShowTargetInformation; because a ped sets the coefficient
                        ' to 0.5, the box matches the model's dimensions.
                        Dim vNormal As Vector3 = Vector3.Normalize(targetPos.HitEntity.Model.GetDimensions())
                        Dim vEntBB As Vector3 = vNormal * (targetPos.HitEntity.Model.GetDimensions().Length() * resizeCoef)

                        Dim vEntRelTopH As Vector3 = Vector3.RelativeTop * vEntBB.Z
                        Dim vEntRelBottomH As Vector3 = Vector3.RelativeBottom * vEntBB.Z
                        Dim vEntRelLeft As Vector3 = Vector3.RelativeLeft * vEntBB.X
                        Dim vEntRelRight As Vector3 = Vector3.RelativeRight * vEntBB.X
                        Dim vEntRelFront As Vector3 = Vector3.RelativeFront * vEntBB.Y
                        Dim vEntRelBack As Vector3 = Vector3.RelativeBack * vEntBB.Y


                        'FRONT
                        Dim _start As Vector3 = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelLeft + vEntRelFront)
                        Dim _end As Vector3 = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelRight + vEntRelFront)
                        Draw3DLine(_start, _end, 255, 255, 255, 255)

                        _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelRight + vEntRelFront)
                        _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelRight + vEntRelFront)
                        Draw3DLine(_start, _end, 255, 255, 255, 255)

                        _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelRight + vEntRelFront)
                        _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelLeft + vEntRelFront)
                        Draw3DLine(_start, _end, 255, 255, 255, 255)

                        _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelLeft + vEntRelFront)
                        _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelLeft + vEntRelFront)
                        Draw3DLine(_start, _end, 255, 255, 255, 255)

                        'BACK
                        _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelLeft + vEntRelBack)
                        _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelRight + vEntRelBack)
                        Draw3DLine(_start, _end, 255, 255, 255, 255)

                        _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelRight + vEntRelBack)
                        _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelRight + vEntRelBack)
                        Draw3DLine(_start, _end, 255, 255, 255, 255)

                        _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelRight + vEntRelBack)
                        _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelLeft + vEntRelBack)
                        Draw3DLine(_start, _end, 255, 255, 255, 255)

                        _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelLeft + vEntRelBack)
                        _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelLeft + vEntRelBack)
                        Draw3DLine(_start, _end, 255, 255, 255, 255)

                        'SIDES
                        _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelLeft + vEntRelFront)
                        _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelLeft + vEntRelBack)
                        Draw3DLine(_start, _end, 255, 255, 255, 255)

                        _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelRight + vEntRelFront)
                        _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelRight + vEntRelBack)
                        Draw3DLine(_start, _end, 255, 255, 255, 255)

                        _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelLeft + vEntRelFront)
                        _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelLeft + vEntRelBack)
                        Draw3DLine(_start, _end, 255, 255, 255, 255)

                        _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelRight + vEntRelFront)
                        _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelRight + vEntRelBack)
                        Draw3DLine(_start, _end, 255, 255, 255, 255)

                        Draw3DLine(targetPos.HitEntity.Position, targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelRight + vEntRelFront), 255, 255, 255, 255)
                        Draw3DLine(targetPos.HitEntity.Position, targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelLeft + vEntRelFront), 255, 255, 255, 255)
                        Draw3DLine(targetPos.HitEntity.Position, targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelRight + vEntRelBack), 255, 255, 255, 255)
                        Draw3DLine(targetPos.HitEntity.Position, targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelLeft + vEntRelBack), 255, 255, 255, 255)

                        Draw3DLine(targetPos.HitEntity.Position, targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelRight + vEntRelFront), 255, 255, 255, 255)
                        Draw3DLine(targetPos.HitEntity.Position, targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelLeft + vEntRelFront), 255, 255, 255, 255)
                        Draw3DLine(targetPos.HitEntity.Position, targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelRight + vEntRelBack), 255, 255, 255, 255)
                        Draw3DLine(targetPos.HitEntity.Position, targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelLeft + vEntRelBack), 255, 255, 255, 255)

                    End If

                End If

            End If

            ' End-of-routine crosshair, drawn at scale 0.5 here, compared with 0.3 in the other
            ' two target overlays.
            Draw3DText("+", GameplayCamera.Position + GameplayCamera.Direction, Nothing, Color.White, True, True, 0.5)

        End If
    End Sub

    ''' <summary>
    ''' Values 0 to 11 in declaration order are passed to the game as component ids, and the ids
    ''' written into the clothing labels assume this order.
    ''' </summary>
    Public Enum PedComponentsVars
        COMPONET_FACE
        COMPONET_HEAD
        COMPONET_HAIR
        COMPONET_TORSO
        COMPONET_LEGS
        COMPONET_HANDS
        COMPONET_FEET
        COMPONET_EYES
        COMPONET_ACCESSORIES
        COMPONET_TASKS
        COMPONET_TEXTURES
        COMPONET_TORSO2
    End Enum

    ''' <summary>
    ''' Values 0 to 2 are passed as prop slot ids and match the numbers written into the Hats,
    ''' Glasses and Earrings labels.
    ''' </summary>
    Public Enum PedPropsVars
        PROP_HATS
        PROP_GLASSES
        PROP_EARS
    End Enum

    ''' <summary>
    ''' Both fields start at byte offset 0, so writing IntValue and reading UIntValue returns the
    ''' same 32 bits as an unsigned value; this is how ConvertHashToModel compares a signed model
    ''' hash with unsigned enum values.
    ''' </summary>
    <StructLayout(LayoutKind.Explicit)>
    Public Structure UnionInt32

        <FieldOffset(0)>
        Public IntValue As Integer

        <FieldOffset(0)>
        Public UIntValue As UInteger
    End Structure

    ''' <summary>
    ''' Looks a label up in the game's text tables. When the game returns the string "NULL", the
    ''' label is treated as missing and the label itself is returned, unchanged when fallbackFixup
    ''' is True and upper-cased otherwise; for example a missing "abc" gives "ABC" by default.
    ''' </summary>
    Public Shared Function GetGXTString(ByVal label As String, Optional ByVal fallbackFixup As Boolean = False) As String
        Dim retVal As String = [Function].Call(Of String)(Hash._GET_LABEL_TEXT, label)

        If retVal <> "NULL" Then
            Return retVal
        ElseIf fallbackFixup Then
            Return label
        Else
            Return label.ToUpper()
        End If
    End Function

    ''' <summary>
    ''' While ShowTargetVehicleModInfo is set, casts a 100-unit camera ray. For a vehicle it lists
    ''' model name, colors, wheel and plate data, mod slots and toggle mods in one column centered
    ''' on the hit point, and draws the same wireframe box as the other target overlays.
    ''' </summary>
    Public Shared Sub ShowTargetVehicleModInformation()

        If ShowTargetVehicleModInfo = True Then
            Dim targetPos As RaycastResult = World.Raycast(GameplayCamera.Position, (GameplayCamera.Position + GameplayCamera.Direction * 100), IntersectOptions.Everything)

            If (targetPos.DitHitAnything) Then


                Dim PosOffset2d As Vector2

                If (targetPos.DitHitEntity = True AndAlso Exists(targetPos.HitEntity)) Then

                    Draw3DText("+", targetPos.HitEntity.Position + Vector3.WorldUp, Nothing, Color.White, True, True, 0.5)

                    Dim resizeCoef As Double = 1


                    If IsVehicle(targetPos.HitEntity) Then
                        ' The lines run from -0.4 to 0.4 in steps of 0.02 of the screen height, so
                        ' the column is centered vertically on the hit point.
                        PosOffset2d = New Vector2(0, -0.4)
                        Draw3DText(ConvertHashToModel(targetPos.HitEntity), targetPos.HitCoords, PosOffset2d)
                        resizeCoef = 0.5

                        ' The hit entity is converted to Vehicle so the color, livery, plate and
                        ' tint properties below can be read.
                        Dim vehicleTarget = CType(targetPos.HitEntity, Vehicle)

                        Dim tmpText = "PrimaryColor: " & vehicleTarget.PrimaryColor
                        PosOffset2d = New Vector2(0, -0.38)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "SecondaryColor: " & vehicleTarget.SecondaryColor
                        PosOffset2d = New Vector2(0, -0.36)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "PearlescentColor: " & vehicleTarget.PearlescentColor
                        PosOffset2d = New Vector2(0, -0.34)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "IsPrimaryColorCustom: " & vehicleTarget.IsPrimaryColorCustom
                        PosOffset2d = New Vector2(0, -0.32)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "IsSecondaryColorCustom: " & vehicleTarget.IsSecondaryColorCustom
                        PosOffset2d = New Vector2(0, -0.3)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        ' The custom colors are shown as separate R, G and B bytes, with alpha
                        ' left out.
                        tmpText = "CustomPrimaryColor(RGB): " & vehicleTarget.CustomPrimaryColor.R & ", " & vehicleTarget.CustomPrimaryColor.G & ", " & vehicleTarget.CustomPrimaryColor.B
                        PosOffset2d = New Vector2(0, -0.28)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "CustomSecondaryColor(RGB): " & vehicleTarget.CustomSecondaryColor.R & ", " & vehicleTarget.CustomSecondaryColor.G & ", " & vehicleTarget.CustomSecondaryColor.B
                        PosOffset2d = New Vector2(0, -0.26)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "RimColor: " & vehicleTarget.RimColor
                        PosOffset2d = New Vector2(0, -0.24)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "NeonLightsColor(RGB): " & vehicleTarget.NeonLightsColor.R & ", " & vehicleTarget.NeonLightsColor.G & ", " & vehicleTarget.NeonLightsColor.B
                        PosOffset2d = New Vector2(0, -0.22)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "TireSmokeColor(RGB): " & vehicleTarget.TireSmokeColor.R & ", " & vehicleTarget.TireSmokeColor.G & ", " & vehicleTarget.TireSmokeColor.B
                        PosOffset2d = New Vector2(0, -0.2)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "WheelType: " & vehicleTarget.WheelType
                        PosOffset2d = New Vector2(0, -0.18)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "Livery: " & vehicleTarget.Livery
                        PosOffset2d = New Vector2(0, -0.16)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        ' The plate style index is read from the game directly and is shown as a
                        ' number.
                        tmpText = "PlateType: " & [Function].Call(Of Integer)(Hash.GET_VEHICLE_NUMBER_PLATE_TEXT_INDEX, vehicleTarget)
                        PosOffset2d = New Vector2(0, -0.14)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "PlateNumber: " & vehicleTarget.NumberPlate
                        PosOffset2d = New Vector2(0, -0.12)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "WindowTint: " & vehicleTarget.WindowTint
                        PosOffset2d = New Vector2(0, -0.1)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        ' Each mod line passes a slot index to GET_VEHICLE_MOD and shows the
                        ' returned mod index for that slot. The lines are not in slot order:
                        ' Exhaust, slot 4, comes after Roof.
                        tmpText = "Spoiler: " & [Function].Call(Of Integer)(Hash.GET_VEHICLE_MOD, vehicleTarget, 0)
                        PosOffset2d = New Vector2(0, -0.08)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "FrontBumper: " & [Function].Call(Of Integer)(Hash.GET_VEHICLE_MOD, vehicleTarget, 1)
                        PosOffset2d = New Vector2(0, -0.06)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "RearBumper: " & [Function].Call(Of Integer)(Hash.GET_VEHICLE_MOD, vehicleTarget, 2)
                        PosOffset2d = New Vector2(0, -0.04)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "SideSkirt: " & [Function].Call(Of Integer)(Hash.GET_VEHICLE_MOD, vehicleTarget, 3)
                        PosOffset2d = New Vector2(0, -0.02)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "Frame: " & [Function].Call(Of Integer)(Hash.GET_VEHICLE_MOD, vehicleTarget, 5)
                        PosOffset2d = New Vector2(0, 0)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "Grille: " & [Function].Call(Of Integer)(Hash.GET_VEHICLE_MOD, vehicleTarget, 6)
                        PosOffset2d = New Vector2(0, 0.02)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "Hood: " & [Function].Call(Of Integer)(Hash.GET_VEHICLE_MOD, vehicleTarget, 7)
                        PosOffset2d = New Vector2(0, 0.04)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "Fender: " & [Function].Call(Of Integer)(Hash.GET_VEHICLE_MOD, vehicleTarget, 8)
                        PosOffset2d = New Vector2(0, 0.06)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "RightFender: " & [Function].Call(Of Integer)(Hash.GET_VEHICLE_MOD, vehicleTarget, 9)
                        PosOffset2d = New Vector2(0, 0.08)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "Roof: " & [Function].Call(Of Integer)(Hash.GET_VEHICLE_MOD, vehicleTarget, 10)
                        PosOffset2d = New Vector2(0, 0.1)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "Exhaust: " & [Function].Call(Of Integer)(Hash.GET_VEHICLE_MOD, vehicleTarget, 4)
                        PosOffset2d = New Vector2(0, 0.12)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "FrontWheels: " & [Function].Call(Of Integer)(Hash.GET_VEHICLE_MOD, vehicleTarget, 23)
                        PosOffset2d = New Vector2(0, 0.14)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "BackWheels: " & [Function].Call(Of Integer)(Hash.GET_VEHICLE_MOD, vehicleTarget, 24)
                        PosOffset2d = New Vector2(0, 0.16)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "Suspension: " & [Function].Call(Of Integer)(Hash.GET_VEHICLE_MOD, vehicleTarget, 15)
                        PosOffset2d = New Vector2(0, 0.18)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        ' Kept in its own variable because the same engine line is drawn twice,
                        ' here at 0.2 and again at 0.4.
                        Dim engineText = "Engine: " & [Function].Call(Of Integer)(Hash.GET_VEHICLE_MOD, vehicleTarget, 11)
                        PosOffset2d = New Vector2(0, 0.2)
                        Draw3DText(engineText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "Brakes: " & [Function].Call(Of Integer)(Hash.GET_VEHICLE_MOD, vehicleTarget, 12)
                        PosOffset2d = New Vector2(0, 0.22)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "Transmission: " & [Function].Call(Of Integer)(Hash.GET_VEHICLE_MOD, vehicleTarget, 13)
                        PosOffset2d = New Vector2(0, 0.24)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "Armor: " & [Function].Call(Of Integer)(Hash.GET_VEHICLE_MOD, vehicleTarget, 16)
                        PosOffset2d = New Vector2(0, 0.26)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        ' These slots are read as on/off toggles through IS_TOGGLE_MOD_ON, so they
                        ' print True or False instead of an index.
                        tmpText = "XenonHeadlights: " & [Function].Call(Of Boolean)(Hash.IS_TOGGLE_MOD_ON, vehicleTarget, 22)
                        PosOffset2d = New Vector2(0, 0.28)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "Turbo: " & [Function].Call(Of Boolean)(Hash.IS_TOGGLE_MOD_ON, vehicleTarget, 18)
                        PosOffset2d = New Vector2(0, 0.3)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "Horn: " & [Function].Call(Of Integer)(Hash.GET_VEHICLE_MOD, vehicleTarget, 14)
                        PosOffset2d = New Vector2(0, 0.32)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        ' Negates whether the tyres can burst, so tyres that cannot burst print
                        ' True.
                        tmpText = "BulletproofTyres: " & Not [Function].Call(Of Boolean)(Hash.GET_VEHICLE_TYRES_CAN_BURST, vehicleTarget)
                        PosOffset2d = New Vector2(0, 0.34)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        ' Reads the variation flag of wheel slots 23 and 24, the same slots shown
                        ' on the FrontWheels and BackWheels lines.
                        tmpText = "FrontTireVariation: " & [Function].Call(Of Boolean)(Hash.GET_VEHICLE_MOD_VARIATION, vehicleTarget, 23)
                        PosOffset2d = New Vector2(0, 0.36)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        tmpText = "BackTireVariation: " & [Function].Call(Of Boolean)(Hash.GET_VEHICLE_MOD_VARIATION, vehicleTarget, 24)
                        PosOffset2d = New Vector2(0, 0.38)
                        Draw3DText(tmpText, targetPos.HitCoords, PosOffset2d)

                        PosOffset2d = New Vector2(0, 0.4)
                        Draw3DText(engineText, targetPos.HitCoords, PosOffset2d)

                        ' Same box as the other target overlays, sized with the vehicle
                        ' coefficient of 0.5 so it matches the model's dimensions.
                        Dim vNormal As Vector3 = Vector3.Normalize(targetPos.HitEntity.Model.GetDimensions())
                        Dim vEntBB As Vector3 = vNormal * (targetPos.HitEntity.Model.GetDimensions().Length() * resizeCoef)

                        Dim vEntRelTopH As Vector3 = Vector3.RelativeTop * vEntBB.Z
                        Dim vEntRelBottomH As Vector3 = Vector3.RelativeBottom * vEntBB.Z
                        Dim vEntRelLeft As Vector3 = Vector3.RelativeLeft * vEntBB.X
                        Dim vEntRelRight As Vector3 = Vector3.RelativeRight * vEntBB.X
                        Dim vEntRelFront As Vector3 = Vector3.RelativeFront * vEntBB.Y
                        Dim vEntRelBack As Vector3 = Vector3.RelativeBack * vEntBB.Y


                        'FRONT
                        Dim _start As Vector3 = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelLeft + vEntRelFront)
                        Dim _end As Vector3 = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelRight + vEntRelFront)
                        Draw3DLine(_start, _end, 255, 255, 255, 255)

                        _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelRight + vEntRelFront)
                        _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelRight + vEntRelFront)
                        Draw3DLine(_start, _end, 255, 255, 255, 255)

                        _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelRight + vEntRelFront)
                        _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelLeft + vEntRelFront)
                        Draw3DLine(_start, _end, 255, 255, 255, 255)

                        _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelLeft + vEntRelFront)
                        _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelLeft + vEntRelFront)
                        Draw3DLine(_start, _end, 255, 255, 255, 255)

                        'BACK
                        _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelLeft + vEntRelBack)
                        _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelRight + vEntRelBack)
                        Draw3DLine(_start, _end, 255, 255, 255, 255)

                        _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelRight + vEntRelBack)
                        _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelRight + vEntRelBack)
                        Draw3DLine(_start, _end, 255, 255, 255, 255)

                        _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelRight + vEntRelBack)
                        _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelLeft + vEntRelBack)
                        Draw3DLine(_start, _end, 255, 255, 255, 255)

                        _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelLeft + vEntRelBack)
                        _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelLeft + vEntRelBack)
                        Draw3DLine(_start, _end, 255, 255, 255, 255)

                        'SIDES
                        _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelLeft + vEntRelFront)
                        _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelLeft + vEntRelBack)
                        Draw3DLine(_start, _end, 255, 255, 255, 255)

                        _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelRight + vEntRelFront)
                        _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelRight + vEntRelBack)
                        Draw3DLine(_start, _end, 255, 255, 255, 255)

                        _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelLeft + vEntRelFront)
                        _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelLeft + vEntRelBack)
                        Draw3DLine(_start, _end, 255, 255, 255, 255)

                        _start = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelRight + vEntRelFront)
                        _end = targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelRight + vEntRelBack)
                        Draw3DLine(_start, _end, 255, 255, 255, 255)

                        Draw3DLine(targetPos.HitEntity.Position, targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelRight + vEntRelFront), 255, 255, 255, 255)
                        Draw3DLine(targetPos.HitEntity.Position, targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelLeft + vEntRelFront), 255, 255, 255, 255)
                        Draw3DLine(targetPos.HitEntity.Position, targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelRight + vEntRelBack), 255, 255, 255, 255)
                        Draw3DLine(targetPos.HitEntity.Position, targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelTopH + vEntRelLeft + vEntRelBack), 255, 255, 255, 255)

                        Draw3DLine(targetPos.HitEntity.Position, targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelRight + vEntRelFront), 255, 255, 255, 255)
                        Draw3DLine(targetPos.HitEntity.Position, targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelLeft + vEntRelFront), 255, 255, 255, 255)
                        Draw3DLine(targetPos.HitEntity.Position, targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelRight + vEntRelBack), 255, 255, 255, 255)
                        Draw3DLine(targetPos.HitEntity.Position, targetPos.HitEntity.GetOffsetInWorldCoords(vEntRelBottomH + vEntRelLeft + vEntRelBack), 255, 255, 255, 255)

                    End If

                End If

            End If

            ' Crosshair one unit in front of the camera, drawn at scale 0.3 on every tick while
            ' the flag is on.
            Draw3DText("+", GameplayCamera.Position + GameplayCamera.Direction, Nothing, Color.White, True, True, 0.3)
        End If
    End Sub


End Class
