' Stand-in for the game's script host: the folder it runs from stands for the game folder. It
' creates every Script class in scripts\*.dll, then reads commands from standard input, one a
' line, that build the world, press or hold keys and run frames, printing what each frame drew.
Imports System.Globalization
Imports System.IO

Module Start
    Declare Sub SetAsyncKeyState Lib "scripts/libuser32.so" (ByVal vkey As Integer, ByVal down As Boolean)

    ReadOnly Scripts As New List(Of Script)
    Dim FrameNumber As Integer

    Sub Main()
        For Each file In Directory.GetFiles(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "scripts"), "*.dll")
            For Each type In Reflection.Assembly.LoadFrom(file).GetTypes().Where(Function(t) t.IsSubclassOf(GetType(Script)) AndAlso Not t.IsAbstract)
                Try
                    Scripts.Add(CType(Activator.CreateInstance(type), Script))
                Catch ex As Reflection.TargetInvocationException
                    Console.WriteLine("error creating {0}: {1}", type.FullName, ex.InnerException.Message)
                End Try
            Next
        Next
        Dim line = Console.ReadLine()
        Do Until line Is Nothing
            Dim words = line.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            Try
                If words.Length > 0 AndAlso Not words(0).StartsWith("#") Then Run(words)
            Catch ex As Exception
                Console.WriteLine("error in '{0}': {1}", line, ex.Message)
            End Try
            line = Console.ReadLine()
        Loop
    End Sub

    Sub Run(ByVal words As String())
        Select Case words(0)
            Case "player"
                Game.Player.Character.Position = Vector(words, 1)
                If words.Length > 4 Then Game.Player.Character.Heading = Number(words(4))
            Case "camera" : GameplayCamera.Position = Vector(words, 1)
            Case "turn" : GameplayCamera.Rotation = Vector(words, 1)
            Case "zone" : World.Zones.Add(Area(words))
            Case "street" : World.Streets.Add(Area(words))
            Case "label" : World.Labels(words(1)) = Rest(words, 2)
            Case "ped", "vehicle", "object"
                Dim model = New Model(words(1), Vector(words, 6)), position = Vector(words, 2), heading = Number(words(5))
                Dim entity = If(words(0) = "ped", New Ped(model, position, heading), If(words(0) = "vehicle", New Vehicle(model, position, heading), New Entity(model, position, heading)))
                Console.WriteLine(entity)
            Case "component", "prop"
                Dim ped = CType(Find(words(1)), Ped)
                Dim slots = If(words(0) = "component", ped.Components, ped.Props)
                slots(words(2), 0) = words(3)
                slots(words(2), 1) = words(4)
            Case "set"
                Dim field = GetType(Vehicle).GetField(words(2))
                Dim text = Rest(words, 3), value As Object = text
                If field.FieldType Is GetType(Color) Then
                    Dim rgb = text.Split(","c)
                    value = Color.FromArgb(rgb(0), rgb(1), rgb(2))
                ElseIf field.FieldType IsNot GetType(String) Then
                    value = Convert.ChangeType(text, field.FieldType, CultureInfo.InvariantCulture)
                End If
                field.SetValue(Find(words(1)), value)
            Case "mod" : CType(Find(words(1)), Vehicle).Mods(words(2)) = words(3)
            Case "toggle" : Switch(CType(Find(words(1)), Vehicle).ToggleMods, words)
            Case "variation" : Switch(CType(Find(words(1)), Vehicle).ModVariations, words)
            Case "press"
                Dim key = CType([Enum].Parse(GetType(Keys), words(1), True), Keys)
                Game.PressedKeys.Add(key)
                ' press raises KeyDown on every script at once, between frames rather than during
                ' one, and the key stays in PressedKeys only until the next frame ends.
                For Each script In Scripts
                    script.RaiseKeyDown(New KeyEventArgs(key))
                Next
            Case "hold", "release" : SetAsyncKeyState([Enum].Parse(GetType(Keys), words(1), True), words(0) = "hold")
            Case "frame"
                For i = 1 To If(words.Length > 1, CInt(words(1)), 1)
                    RunFrame()
                Next
            Case "wait" : Threading.Thread.Sleep(CInt(words(1)))
            Case "list"
                For Each entity In World.Entities
                    Console.WriteLine(entity)
                Next
            Case Else : Console.WriteLine("unknown command: " & words(0))
        End Select
    End Sub

    Sub RunFrame()
        FrameNumber += 1
        Console.WriteLine("frame " & FrameNumber)
        ' Scripts tick in turn on this one thread, so a Script.Wait inside a Tick stalls the whole
        ' host, whereas the game's Wait pauses only that script.
        For Each script In Scripts
            ' A script whose Tick throws is reported and ticked again next frame, whereas the
            ' game's script host aborts a script on an unhandled exception.
            Try
                script.RaiseTick()
            Catch ex As Exception
                Console.WriteLine("error in {0}.Tick: {1}", script.GetType().FullName, ex.Message)
            End Try
        Next
        For Each drawn In Native.Function.EndFrame()
            Console.WriteLine("  " & drawn)
        Next
    End Sub

    Function Number(ByVal word As String) As Single
        Return Single.Parse(word, CultureInfo.InvariantCulture)
    End Function

    Function Vector(ByVal words As String(), ByVal first As Integer) As Vector3
        Return New Vector3(Number(words(first)), Number(words(first + 1)), Number(words(first + 2)))
    End Function

    Function Rest(ByVal words As String(), ByVal first As Integer) As String
        Return String.Join(" ", words.Skip(first))
    End Function

    ''' <summary>zone|street X1 Y1 X2 Y2 NAME: the rectangle between two corners.</summary>
    Function Area(ByVal words As String()) As KeyValuePair(Of String, RectangleF)
        Dim x1 = Number(words(1)), y1 = Number(words(2)), x2 = Number(words(3)), y2 = Number(words(4))
        Return New KeyValuePair(Of String, RectangleF)(Rest(words, 5), RectangleF.FromLTRB(System.Math.Min(x1, x2), System.Math.Min(y1, y2), System.Math.Max(x1, x2), System.Math.Max(y1, y2)))
    End Function

    Function Find(ByVal handle As String) As Entity
        Return World.Entities.First(Function(e) e.Handle = CInt(handle))
    End Function

    ''' <summary>toggle|variation HANDLE SLOT on|off</summary>
    Sub Switch(ByVal slots As HashSet(Of Integer), ByVal words As String())
        If words(3) = "on" Then slots.Add(words(2)) Else slots.Remove(words(2))
    End Sub
End Module
