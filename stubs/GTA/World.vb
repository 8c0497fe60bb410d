' Stand-in for the game's script API: a small world of entities, zones, streets and labels, which
' the host builds from its commands and the natives answer from.
Namespace GTA

    Public Structure Model
        Public ReadOnly Name As String
        Private ReadOnly Dimensions As Vector3

        Public Sub New(ByVal name As String, ByVal dimensions As Vector3)
            Me.Name = name
            Me.Dimensions = dimensions
        End Sub

        ''' <summary>The game's one-at-a-time hash of the lower-cased model name.</summary>
        Public ReadOnly Property Hash As Integer
            Get
                Dim h As ULong = 0
                For Each c In Text.Encoding.ASCII.GetBytes(Name.ToLowerInvariant())
                    h = (h + c) And &HFFFFFFFFUL
                    h = (h + (h << 10)) And &HFFFFFFFFUL
                    h = h Xor (h >> 6)
                Next
                h = (h + (h << 3)) And &HFFFFFFFFUL
                h = h Xor (h >> 11)
                h = (h + (h << 15)) And &HFFFFFFFFUL
                Return BitConverter.ToInt32(BitConverter.GetBytes(CUInt(h)), 0)
            End Get
        End Property

        Public Function GetDimensions() As Vector3
            Return Dimensions
        End Function
    End Structure

    ''' <summary>An object when neither a ped nor a vehicle. Creating one puts it into the world.</summary>
    Public Class Entity
        Private Shared LastHandle As Integer
        Public ReadOnly Handle As Integer
        Public Property Model As Model
        Public Property Position As Vector3
        ''' <summary>Degrees; 0 faces +Y and 90 faces -X.</summary>
        Public Property Heading As Single
        Public Property Alpha As Integer = 255

        Public Sub New(ByVal model As Model, ByVal position As Vector3, ByVal heading As Single)
            ' Creating an entity here registers it in World.Entities at once, with handles
            ' counting up from 1. In the game's API an Entity only wraps a handle the game already
            ' made.
            LastHandle += 1
            Handle = LastHandle
            Me.Model = model
            Me.Position = position
            Me.Heading = heading
            World.Entities.Add(Me)
        End Sub

        Public ReadOnly Property IsOnScreen As Boolean
            Get
                Return GameplayCamera.Project(Position, Nothing)
            End Get
        End Property

        Public Sub ResetAlpha()
            Alpha = 255
        End Sub

        Public Sub Delete()
            World.Entities.Remove(Me)
        End Sub

        Public Function GetOffsetInWorldCoords(ByVal offset As Vector3) As Vector3
            ' Only the heading turns the offset here, while the game applies the entity's full
            ' rotation, so pitch and roll also count there.
            Return Position + Turn(offset, Heading)
        End Function

        Friend Shared Function Turn(ByVal v As Vector3, ByVal degrees As Single) As Vector3
            Dim c = System.Math.Cos(degrees * System.Math.PI / 180), s = System.Math.Sin(degrees * System.Math.PI / 180)
            Return New Vector3(v.X * c - v.Y * s, v.X * s + v.Y * c, v.Z)
        End Function

        Public Overrides Function ToString() As String
            Return String.Format("{0} {1} {2} at {3} heading {4} alpha {5}", If(TypeOf Me Is Ped, "ped", If(TypeOf Me Is Vehicle, "vehicle", "object")), Handle, Model.Name, Position, Heading, Alpha)
        End Function
    End Class

    Public Class Ped
        Inherits Entity
        ''' <summary>Drawable and texture index of components 0 to 11.</summary>
        Public ReadOnly Components(11, 1) As Integer
        ''' <summary>Index and texture of props 0 to 2; -1 where none is worn.</summary>
        Public ReadOnly Props(,) As Integer = {{-1, -1}, {-1, -1}, {-1, -1}}

        Public Sub New(ByVal model As Model, ByVal position As Vector3, ByVal heading As Single)
            MyBase.New(model, position, heading)
        End Sub
    End Class

    Public Class Vehicle
        Inherits Entity
        Public PrimaryColor, SecondaryColor, PearlescentColor, RimColor, WheelType, WindowTint, PlateType As Integer
        Public Livery As Integer = -1
        Public IsPrimaryColorCustom, IsSecondaryColorCustom As Boolean
        Public CustomPrimaryColor, CustomSecondaryColor, NeonLightsColor, TireSmokeColor As Color
        Public NumberPlate As String = ""
        Public CanTyresBurst As Boolean = True
        ''' <summary>Mod index by slot; a slot not held is the stock part.</summary>
        Public ReadOnly Mods As New Dictionary(Of Integer, Integer)
        Public ReadOnly ToggleMods As New HashSet(Of Integer)
        Public ReadOnly ModVariations As New HashSet(Of Integer)

        Public Sub New(ByVal model As Model, ByVal position As Vector3, ByVal heading As Single)
            MyBase.New(model, position, heading)
        End Sub
    End Class

    Public Enum IntersectOptions
        Everything = -1
    End Enum

    Public Class RaycastResult
        Public ReadOnly Property DitHitAnything As Boolean
        Public ReadOnly Property HitEntity As Entity
        Public ReadOnly Property HitCoords As Vector3

        Public Sub New(ByVal hit As Boolean, ByVal entity As Entity, ByVal coords As Vector3)
            DitHitAnything = hit
            HitEntity = entity
            HitCoords = coords
        End Sub

        Public ReadOnly Property DitHitEntity As Boolean
            Get
                Return HitEntity IsNot Nothing
            End Get
        End Property
    End Class

    Public NotInheritable Class World
        Public Shared ReadOnly Entities As New List(Of Entity)
        Public Shared ReadOnly Zones As New List(Of KeyValuePair(Of String, RectangleF))
        Public Shared ReadOnly Streets As New List(Of KeyValuePair(Of String, RectangleF))
        ''' <summary>Label texts; the game finds a label whatever its case.</summary>
        Public Shared ReadOnly Labels As New Dictionary(Of String, String)(StringComparer.OrdinalIgnoreCase)

        Public Shared Function GetNearbyEntities(ByVal position As Vector3, ByVal radius As Single) As Entity()
            Return Entities.Where(Function(e) e.Position.DistanceTo(position) <= radius).ToArray()
        End Function

        Public Shared Function GetDistance(ByVal a As Vector3, ByVal b As Vector3) As Single
            Return a.DistanceTo(b)
        End Function

        Public Shared Function GetStreetName(ByVal position As Vector3) As String
            Return NameAt(Streets, position)
        End Function

        ''' <summary>The first area holding the point, or "" where none does.</summary>
        Friend Shared Function NameAt(ByVal areas As List(Of KeyValuePair(Of String, RectangleF)), ByVal position As Vector3) As String
            Return areas.FirstOrDefault(Function(a) a.Value.Contains(position.X, position.Y)).Key & ""
        End Function

        ''' <summary>
        ''' The nearest hit along the segment: an entity's box (its model's size, centred on its
        ''' position and turned by its heading) or the ground at Z 0.
        ''' </summary>
        Public Shared Function Raycast(ByVal source As Vector3, ByVal target As Vector3, ByVal options As IntersectOptions, Optional ByVal ignoreEntity As Entity = Nothing) As RaycastResult
            ' options is never read, so any entity and the ground can be hit whatever is passed.
            ' The game's flags limit what the ray tests.
            Dim nearest As Single = 2, hitEntity As Entity = Nothing
            For Each entity In Entities
                If entity Is ignoreEntity Then Continue For
                Dim origin = Entity.Turn(source - entity.Position, -entity.Heading)
                Dim direction = Entity.Turn(target - source, -entity.Heading)
                Dim half = entity.Model.GetDimensions() * 0.5F
                Dim enter As Single = 0, leave As Single = 1
                For Each axis In {(origin.X, direction.X, half.X), (origin.Y, direction.Y, half.Y), (origin.Z, direction.Z, half.Z)}
                    If System.Math.Abs(axis.Item2) < 0.000001 Then
                        If System.Math.Abs(axis.Item1) > axis.Item3 Then leave = -1
                    Else
                        Dim t1 = (-axis.Item3 - axis.Item1) / axis.Item2, t2 = (axis.Item3 - axis.Item1) / axis.Item2
                        enter = System.Math.Max(enter, System.Math.Min(t1, t2))
                        leave = System.Math.Min(leave, System.Math.Max(t1, t2))
                    End If
                Next
                If enter <= leave AndAlso enter < nearest Then
                    nearest = enter
                    hitEntity = entity
                End If
            Next
            If target.Z < 0 AndAlso source.Z >= 0 AndAlso source.Z / (source.Z - target.Z) < nearest Then
                nearest = source.Z / (source.Z - target.Z)
                hitEntity = Nothing
            End If
            Return New RaycastResult(nearest <= 1, hitEntity, source + (target - source) * nearest)
        End Function
    End Class

    ''' <summary>A few real vehicle models, each valued with the hash of its name.</summary>
    Public Enum VehicleHash As UInteger
        Adder = 3078201489UI
        Zentorno = 2891838741UI
        Infernus = 418536135
        Police = 2046537925
        Taxi = 3338918751UI
    End Enum

    ''' <summary>A few real ped models, each valued with the hash of its name.</summary>
    Public Enum PedHash As UInteger
        A_M_Y_Hipster_01 = 587703123
        A_F_Y_Tourist_01 = 1446741360
        S_M_Y_Cop_01 = 1581098148
        Player_Zero = 225514697
    End Enum

End Namespace
