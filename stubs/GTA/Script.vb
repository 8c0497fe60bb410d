' Stand-in for the game's script API: the base class of every script, which the host creates,
' ticks once a frame and tells of each key press, and the game's player and pressed keys.
Namespace GTA

    Public MustInherit Class Script
        Public Event Tick As EventHandler
        Public Event KeyDown As KeyEventHandler

        Public Shared Sub Wait(ByVal ms As Integer)
            Threading.Thread.Sleep(ms)
        End Sub

        ' Called by the host.
        Public Sub RaiseTick()
            RaiseEvent Tick(Me, EventArgs.Empty)
        End Sub

        Public Sub RaiseKeyDown(ByVal e As KeyEventArgs)
            RaiseEvent KeyDown(Me, e)
        End Sub
    End Class

    Public Class Player
        Public Property Character As New Ped(New Model("player_zero", New Vector3(0.6F, 0.6F, 1.8F)), New Vector3(0, 0, 0.9F), 0)
    End Class

    Public NotInheritable Class Game
        Public Shared ReadOnly Property Player As New Player

        ''' <summary>Keys the host pressed since the last frame.</summary>
        Public Shared ReadOnly PressedKeys As New HashSet(Of Keys)

        Public Shared Function IsKeyPressed(ByVal key As Keys) As Boolean
            Return PressedKeys.Contains(key)
        End Function
    End Class

    ''' <summary>
    ''' Rotation is in degrees: X pitch, Y roll, Z yaw; yaw 0 looks along +Y and turns to the left.
    ''' </summary>
    Public NotInheritable Class GameplayCamera
        Public Shared Property Position As New Vector3(0, -5, 2)
        Public Shared Property Rotation As Vector3

        Public Shared ReadOnly Property Direction As Vector3
            Get
                Dim pitch = Rotation.X * System.Math.PI / 180, yaw = Rotation.Z * System.Math.PI / 180
                Return New Vector3(-System.Math.Sin(yaw) * System.Math.Cos(pitch), System.Math.Cos(yaw) * System.Math.Cos(pitch), System.Math.Sin(pitch))
            End Get
        End Property

        ''' <summary>
        ''' Perspective projection with a 50 degree vertical field of view on a 16:9 screen; False
        ''' for a point behind the camera or off the screen.
        ''' </summary>
        Friend Shared Function Project(ByVal point As Vector3, ByRef screen As Vector2) As Boolean
            Dim yaw = Rotation.Z * System.Math.PI / 180
            Dim forward = Direction, right = New Vector3(System.Math.Cos(yaw), System.Math.Sin(yaw), 0)
            Dim up = Vector3.Cross(right, forward)
            Dim d = point - Position, depth = Vector3.Dot(d, forward)
            If depth <= 0.01 Then Return False
            Dim tanHalf = System.Math.Tan(25 * System.Math.PI / 180)
            screen = New Vector2(0.5 + Vector3.Dot(d, right) / (depth * tanHalf * 16 / 9) / 2, 0.5 - Vector3.Dot(d, up) / (depth * tanHalf) / 2)
            Return screen.X >= 0 AndAlso screen.X <= 1 AndAlso screen.Y >= 0 AndAlso screen.Y <= 1
        End Function
    End Class

End Namespace
