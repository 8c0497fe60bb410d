' Stand-in for the game's script API: its vector types.
Namespace GTA.Math

    Public Structure Vector2
        Public X, Y As Single

        Public Sub New(ByVal x As Single, ByVal y As Single)
            Me.X = x
            Me.Y = y
        End Sub

        Public Shared Operator +(ByVal a As Vector2, ByVal b As Vector2) As Vector2
            Return New Vector2(a.X + b.X, a.Y + b.Y)
        End Operator
    End Structure

    Public Structure Vector3
        Public X, Y, Z As Single

        Public Sub New(ByVal x As Single, ByVal y As Single, ByVal z As Single)
            Me.X = x
            Me.Y = y
            Me.Z = z
        End Sub

        Public Shared ReadOnly Property Zero As Vector3
        Public Shared ReadOnly Property WorldUp As New Vector3(0, 0, 1)
        Public Shared ReadOnly Property RelativeRight As New Vector3(1, 0, 0)
        Public Shared ReadOnly Property RelativeLeft As New Vector3(-1, 0, 0)
        Public Shared ReadOnly Property RelativeFront As New Vector3(0, 1, 0)
        Public Shared ReadOnly Property RelativeBack As New Vector3(0, -1, 0)
        Public Shared ReadOnly Property RelativeTop As New Vector3(0, 0, 1)
        Public Shared ReadOnly Property RelativeBottom As New Vector3(0, 0, -1)

        Public Function Length() As Single
            Return System.Math.Sqrt(Dot(Me, Me))
        End Function

        Public Function DistanceTo(ByVal position As Vector3) As Single
            Return (position - Me).Length()
        End Function

        Public Shared Function Normalize(ByVal vector As Vector3) As Vector3
            Dim length = vector.Length()
            Return If(length = 0, Zero, vector * (1 / length))
        End Function

        ''' <summary>
        ''' Dot and Cross are Friend here, so scripts cannot call them. In the game's script API
        ''' both are public.
        ''' </summary>
        Friend Shared Function Dot(ByVal a As Vector3, ByVal b As Vector3) As Single
            Return a.X * b.X + a.Y * b.Y + a.Z * b.Z
        End Function

        Friend Shared Function Cross(ByVal a As Vector3, ByVal b As Vector3) As Vector3
            Return New Vector3(a.Y * b.Z - a.Z * b.Y, a.Z * b.X - a.X * b.Z, a.X * b.Y - a.Y * b.X)
        End Function

        Public Shared Operator +(ByVal a As Vector3, ByVal b As Vector3) As Vector3
            Return New Vector3(a.X + b.X, a.Y + b.Y, a.Z + b.Z)
        End Operator

        Public Shared Operator -(ByVal a As Vector3, ByVal b As Vector3) As Vector3
            Return New Vector3(a.X - b.X, a.Y - b.Y, a.Z - b.Z)
        End Operator

        Public Shared Operator *(ByVal a As Vector3, ByVal scale As Single) As Vector3
            Return New Vector3(a.X * scale, a.Y * scale, a.Z * scale)
        End Operator

        Public Overrides Function ToString() As String
            Return String.Format("X:{0} Y:{1} Z:{2}", X, Y, Z)
        End Function
    End Structure

End Namespace
