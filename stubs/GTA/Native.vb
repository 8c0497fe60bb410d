' Stand-in for the game's script API: its native functions, answered from the stand-in world.
' What the drawing natives draw is recorded for the frame and handed to the host.
Imports System.Globalization

Namespace GTA.Native

    Public Enum Hash
        DOES_ENTITY_EXIST
        DRAW_LINE
        GET_ENTITY_TYPE
        GET_NAME_OF_ZONE
        GET_PED_DRAWABLE_VARIATION
        GET_PED_PROP_INDEX
        GET_PED_PROP_TEXTURE_INDEX
        GET_PED_TEXTURE_VARIATION
        GET_VEHICLE_MOD
        GET_VEHICLE_MOD_VARIATION
        GET_VEHICLE_NUMBER_PLATE_TEXT_INDEX
        GET_VEHICLE_TYRES_CAN_BURST
        HAS_NAMED_PTFX_ASSET_LOADED
        IS_ENTITY_A_PED
        IS_ENTITY_A_VEHICLE
        IS_TOGGLE_MOD_ON
        REQUEST_NAMED_PTFX_ASSET
        SET_TEXT_CENTRE
        SET_TEXT_COLOUR
        SET_TEXT_DROPSHADOW
        SET_TEXT_DROP_SHADOW
        SET_TEXT_EDGE
        SET_TEXT_FONT
        SET_TEXT_OUTLINE
        SET_TEXT_RIGHT_JUSTIFY
        SET_TEXT_SCALE
        _ADD_TEXT_COMPONENT_STRING
        _DRAW_TEXT
        _GET_LABEL_TEXT
        _SET_PTFX_ASSET_NEXT_CALL
        _SET_TEXT_ENTRY
        _START_PARTICLE_FX_NON_LOOPED_ON_ENTITY
        _WORLD3D_TO_SCREEN2D
    End Enum

    Public Class InputArgument
        Friend ReadOnly Value As Object

        Private Sub New(ByVal value As Object)
            Me.Value = value
        End Sub

        Public Shared Widening Operator CType(ByVal value As Integer) As InputArgument
            Return New InputArgument(value)
        End Operator
        Public Shared Widening Operator CType(ByVal value As Double) As InputArgument
            Return New InputArgument(value)
        End Operator
        Public Shared Widening Operator CType(ByVal value As Boolean) As InputArgument
            Return New InputArgument(value)
        End Operator
        Public Shared Widening Operator CType(ByVal value As String) As InputArgument
            Return New InputArgument(value)
        End Operator
        Public Shared Widening Operator CType(ByVal value As Entity) As InputArgument
            Return New InputArgument(value)
        End Operator
        Public Shared Widening Operator CType(ByVal value As OutputArgument) As InputArgument
            Return New InputArgument(value)
        End Operator
    End Class

    Public Class OutputArgument
        Friend Value As Object

        Public Function GetResult(Of T)() As T
            Return CType(Value, T)
        End Function
    End Class

    Public NotInheritable Class [Function]
        Private Shared ReadOnly Drawn As New List(Of String)
        Private Shared ReadOnly RequestedAssets As New HashSet(Of String), LoadedAssets As New HashSet(Of String)
        Private Shared NextAsset As String
        ' The text being built up by the text natives until _DRAW_TEXT draws it.
        Private Shared ReadOnly TextParts As New Text.StringBuilder
        Private Shared TextFont As Integer, TextScale As Double, TextColour As String, TextAlign As String, TextStyle As String

        Public Shared Sub [Call](ByVal hash As Hash, ParamArray arguments As InputArgument())
            [Call](Of Object)(hash, arguments)
        End Sub

        ''' <summary>
        ''' A hash with no case in Answer does nothing and gives Nothing, which becomes the default
        ''' of T. In the game every hash runs its native.
        ''' </summary>
        Public Shared Function [Call](Of T)(ByVal hash As Hash, ParamArray arguments As InputArgument()) As T
            Dim a = arguments.Select(Function(argument) argument.Value).ToArray()
            Dim result = Answer(hash, a)
            Return If(result Is Nothing, Nothing, CType(result, T))
        End Function

        Private Shared Function Answer(ByVal hash As Hash, ByVal a As Object()) As Object
            Select Case hash
                Case Hash.SET_TEXT_FONT : TextFont = a(0)
                Case Hash.SET_TEXT_SCALE : TextScale = a(1)
                Case Hash.SET_TEXT_COLOUR : TextColour = String.Join(",", a)
                Case Hash.SET_TEXT_DROP_SHADOW : TextStyle &= " shadow"
                Case Hash.SET_TEXT_DROPSHADOW : If CInt(a(0)) <> 0 Then TextStyle &= " shadow"
                Case Hash.SET_TEXT_OUTLINE : TextStyle &= " outline"
                ' SET_TEXT_EDGE is ignored here, so drawn text never records an edge, though in
                ' the game it sets an edge on the text.
                Case Hash.SET_TEXT_EDGE
                Case Hash.SET_TEXT_CENTRE : If CBool(a(0)) Then TextAlign = "center"
                Case Hash.SET_TEXT_RIGHT_JUSTIFY : If CBool(a(0)) Then TextAlign = "right"
                Case Hash._SET_TEXT_ENTRY : TextParts.Clear()
                Case Hash._ADD_TEXT_COMPONENT_STRING : TextParts.Append(a(0))
                Case Hash._DRAW_TEXT
                    Drawn.Add(String.Format(CultureInfo.InvariantCulture, "text ""{0}"" at {1:0.###},{2:0.###} scale {3:0.###} colour {4} font {5} align {6} style{7}",
                                            TextParts, a(0), a(1), TextScale, TextColour, TextFont, If(TextAlign, "left"), If(TextStyle, " none")))
                    TextParts.Clear()
                    TextAlign = Nothing
                    TextStyle = Nothing
                Case Hash.DRAW_LINE
                    Drawn.Add(String.Format(CultureInfo.InvariantCulture, "line {0:0.###},{1:0.###},{2:0.###} -> {3:0.###},{4:0.###},{5:0.###} colour {6},{7},{8},{9}", a))
                Case Hash._WORLD3D_TO_SCREEN2D
                    Dim screen As Vector2
                    Dim visible = GameplayCamera.Project(New Vector3(a(0), a(1), a(2)), screen)
                    CType(a(3), OutputArgument).Value = screen.X
                    CType(a(4), OutputArgument).Value = screen.Y
                    Return visible
                Case Hash.HAS_NAMED_PTFX_ASSET_LOADED : Return LoadedAssets.Contains(a(0))
                ' A requested asset counts as loaded from the next frame on, once EndFrame adds
                ' it; in the game an asset loads in the background over an unknown number of
                ' frames.
                Case Hash.REQUEST_NAMED_PTFX_ASSET : RequestedAssets.Add(a(0))
                Case Hash._SET_PTFX_ASSET_NEXT_CALL : NextAsset = a(0)
                Case Hash._START_PARTICLE_FX_NON_LOOPED_ON_ENTITY
                    ' An effect whose asset is not loaded yet shows nothing.
                    If LoadedAssets.Contains(NextAsset) Then Drawn.Add(String.Format(CultureInfo.InvariantCulture, "effect {0} ({1}) on {2} size {3:0.###}", a(0), NextAsset, a(1), a(8)))
                    NextAsset = Nothing
                Case Hash.GET_NAME_OF_ZONE : Return World.NameAt(World.Zones, New Vector3(a(0), a(1), a(2)))
                Case Hash._GET_LABEL_TEXT : Return If(World.Labels.ContainsKey(a(0)), World.Labels(a(0)), "NULL")
                ' The entity object itself arrives here and is looked up in World.Entities,
                ' whereas in the game an entity argument reaches the native as its handle.
                Case Hash.DOES_ENTITY_EXIST : Return World.Entities.Contains(a(0))
                Case Hash.IS_ENTITY_A_PED : Return TypeOf a(0) Is Ped
                Case Hash.IS_ENTITY_A_VEHICLE : Return TypeOf a(0) Is Vehicle
                ' Anything that is not a ped or a vehicle gives 3 here, even a value that is no
                ' entity at all, while the game gives 0 where there is no entity.
                Case Hash.GET_ENTITY_TYPE : Return If(TypeOf a(0) Is Ped, 1, If(TypeOf a(0) Is Vehicle, 2, 3))
                Case Hash.GET_PED_DRAWABLE_VARIATION : Return CType(a(0), Ped).Components(a(1), 0)
                Case Hash.GET_PED_TEXTURE_VARIATION : Return CType(a(0), Ped).Components(a(1), 1)
                Case Hash.GET_PED_PROP_INDEX : Return CType(a(0), Ped).Props(a(1), 0)
                Case Hash.GET_PED_PROP_TEXTURE_INDEX : Return CType(a(0), Ped).Props(a(1), 1)
                Case Hash.GET_VEHICLE_MOD
                    Dim index As Integer
                    Return If(CType(a(0), Vehicle).Mods.TryGetValue(a(1), index), index, -1)
                Case Hash.IS_TOGGLE_MOD_ON : Return CType(a(0), Vehicle).ToggleMods.Contains(a(1))
                Case Hash.GET_VEHICLE_MOD_VARIATION : Return CType(a(0), Vehicle).ModVariations.Contains(a(1))
                Case Hash.GET_VEHICLE_TYRES_CAN_BURST : Return CType(a(0), Vehicle).CanTyresBurst
                Case Hash.GET_VEHICLE_NUMBER_PLATE_TEXT_INDEX : Return CType(a(0), Vehicle).PlateType
            End Select
            Return Nothing
        End Function

        ''' <summary>
        ''' Called by the host after each frame: hands over what the frame drew, loads the assets
        ''' requested during it and forgets the keys pressed before it.
        ''' </summary>
        Public Shared Function EndFrame() As String()
            Dim lines = Drawn.ToArray()
            Drawn.Clear()
            LoadedAssets.UnionWith(RequestedAssets)
            RequestedAssets.Clear()
            Game.PressedKeys.Clear()
            Return lines
        End Function
    End Class

End Namespace
