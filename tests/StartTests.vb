Imports System.IO

''' <summary>
''' Each test runs the start, which loads the script from its scripts folder as the game's host
''' does, feeds it commands and reads what it printed.
''' </summary>
Public Class StartTests
    ''' <summary>
    ''' Start.exe, its scripts folder and DeveloperHelper.cfg are looked for two directories above
    ''' the test binaries; every run and the cfg rewrite use this path.
    ''' </summary>
    Private Shared ReadOnly GameFolder As String = Path.GetFullPath(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "game"))

    ''' <summary>
    ''' Each command becomes one stdin line, so a test chains commands with '|'; everything the host
    ''' printed, in frame sections, comes back as one string.
    ''' </summary>
    Private Shared Function RunStart(ByVal commands As String) As String
        Dim info As New ProcessStartInfo("mono", "Start.exe") With {.WorkingDirectory = GameFolder, .UseShellExecute = False, .RedirectStandardInput = True, .RedirectStandardOutput = True}
        ' MONO_IOMAP=all lets Mono ignore case and backslash differences in the file paths the
        ' host opens.
        info.EnvironmentVariables("MONO_IOMAP") = "all"
        Using start = Process.Start(info)
            ' Commands therefore cannot contain '|' themselves.
            start.StandardInput.Write(commands.Replace("|", vbLf))
            ' Closing stdin ends the command stream, so the host can finish after the last
            ' command.
            start.StandardInput.Close()
            ' Output is read to the end before WaitForExit, since waiting first could block for
            ' good once the redirected pipe fills.
            Dim output = start.StandardOutput.ReadToEnd()
            start.WaitForExit()
            Return output
        End Using
    End Function

    ''' <summary>What frame n printed.</summary>
    Private Shared Function Frame(ByVal output As String, ByVal n As Integer) As String
        ' The line feed in the marker keeps "frame 1" from matching "frame 10"; a missing frame n
        ' gives -1, and Substring then throws.
        Dim from = output.IndexOf("frame " & n & vbLf)
        Dim [to] = output.IndexOf("frame " & (n + 1) & vbLf)
        ' The last frame runs to the end of output, so an empty frame 5 comes back as exactly
        ' "frame 5" plus a line feed, which several tests compare against.
        Return output.Substring(from, If([to] < 0, output.Length, [to]) - from)
    End Function

    ''' <summary>How many of what a frame printed start with the prefix.</summary>
    Private Shared Function CountLines(ByVal frame As String, ByVal prefix As String) As Integer
        ' Prefixes carry the host's two-space indent, e.g. "  line " counts every drawn line of a
        ' frame.
        Return frame.Split(vbLf).Count(Function(line) line.StartsWith(prefix))
    End Function

    ''' <summary>
    ''' Opens the menu, moves down from the item selected last and selects: downs + 2 frames.
    ''' </summary>
    Private Shared Function SelectItem(ByVal downs As Integer) As String
        ' SelectItem(1) expands to "press F7|frame|press Down|frame|press Enter|frame|"; frames of
        ' chained selections add up, e.g. 2 + 4 + 6 = 12 for selections with 0, 2 and 4 downs.
        Return "press F7|frame|" & String.Concat(Enumerable.Repeat("press Down|frame|", downs)) & "press Enter|frame|"
    End Function

    ''' <summary>
    ''' F5 draws nothing in frame 1; F7 opens the menu in frame 2, with the cursor, shown as "&gt;
    ''' ", on the first item.
    ''' </summary>
    <Fact>
    Public Sub Load_HotkeyFromTheCfgOpensTheMenuWithItsSevenItems()
        Dim output = RunStart("press F5|frame|press F7|frame|")
        Assert.DoesNotContain("Developer Tool", Frame(output, 1))
        Dim menu = Frame(output, 2)
        Assert.Contains("""Developer Tool""", menu)
        For Each item In {"> Show Player Info", "  Show Model Hashes", "  Show Target Info", "  Show Ped Clothes Info", "  Show Vehicle Mod Info", "  Remove Target Entity", "  Disable All"}
            Assert.Contains("""" & item & """", menu)
        Next
    End Sub

    ''' <summary>
    ''' The cfg is overwritten with an unparsable key and restored in Finally, so later runs see the
    ''' original; the failed constructor leaves frame 1 without any drawing, not even the crosshair.
    ''' </summary>
    <Fact>
    Public Sub Load_ValueThatIsNoKeyNameStopsTheConstructor()
        Dim cfg = Path.Combine(GameFolder, "scripts", "DeveloperHelper.cfg")
        Dim kept = File.ReadAllText(cfg)
        File.WriteAllText(cfg, "HotKey=NotAKey" & vbLf)
        Try
            Dim output = RunStart("press F7|frame|")
            Assert.Contains("error creating Developer_Tool.DeveloperHelper: Requested value 'NotAKey' was not found.", output)
            Assert.Equal("frame 1" & vbLf, Frame(output, 1))
        Finally
            File.WriteAllText(cfg, kept)
        End Try
    End Sub

    ''' <summary>
    ''' SelectItem(1) fills frames 1-3, so frame 3 has the menu closed and the crosshair at scale
    ''' 0.5; frame 4 reopens it with the tick, Enter in frame 5 unticks and closes it, leaving an
    ''' empty frame, and frame 6 shows the item unticked.
    ''' </summary>
    <Fact>
    Public Sub Menu_SelectingTicksAnItemSetsItsModeAndClosesTheMenu_SelectingAgainUnticks()
        Dim output = RunStart(SelectItem(1) & "press F7|frame|press Enter|frame|press F7|frame|")
        Assert.DoesNotContain("Developer Tool", Frame(output, 3))
        Assert.Contains("text ""+"" at 0.5,0.5 scale 0.5", Frame(output, 3))
        Assert.Contains("""> Show Model Hashes [Tick]""", Frame(output, 4))
        Assert.Equal("frame 5" & vbLf, Frame(output, 5))
        Assert.Contains("""> Show Model Hashes""", Frame(output, 6))
    End Sub

    ''' <summary>
    ''' Player Info takes frames 1-2, two downs to Target Info take 3-6 and four more to Disable All
    ''' take 7-12; frame 12 is empty, and frame 13 reopens the menu with the cursor off Target Info
    ''' and nothing ticked.
    ''' </summary>
    <Fact>
    Public Sub DisableAll_ClearsEveryBadgeAndMode()
        Dim output = RunStart(SelectItem(0) & SelectItem(2) & SelectItem(4) & "press F7|frame|")
        Assert.Contains("Player Position X", Frame(output, 6))
        Assert.Contains("text ""+"" at 0.5,0.5 scale 0.3", Frame(output, 6))
        Assert.Equal("frame 12" & vbLf, Frame(output, 12))
        Assert.Contains("""  Show Target Info""", Frame(output, 13))
        Assert.DoesNotContain("[Tick]", Frame(output, 13))
    End Sub

    <Fact>
    Public Sub PlayerInfo_DrawsThreeWholeRowsWithThePlayerCameraZoneAndStreet()
        ' The player's later move to X 2500 takes it from the Downtown rectangle into Vinewood in
        ' frame 3, while X 1234.5678 prints as 1234.568.
        Dim output = RunStart("player 1234.5678 -2345.25 31.75 123.5|camera 1230.125 -2350.5 33.25|turn -10.5 0 45.25|zone 1000 -3000 2000 -2000 Downtown|zone 2000 -3000 3000 -2000 Vinewood|street 1000 -2400 3000 -2300 Power Street|" &
                              SelectItem(0) & "player 2500 -2345.25 31.75 90|frame|")
        Dim rows = Frame(output, 2)
        Assert.Contains("text ""Player Position X: 1234.568    Player Position Y: -2345.25    Player Position Z: 31.75    Player Heading: 123.5"" at 0.5,0.896 scale 0.4 colour 255,255,255,255 font 0 align right style outline", rows)
        Assert.Contains("text ""Camera Position X: 1230.125    Camera Position Y: -2350.5    Camera Position Z: 33.25~n~ Camera Rotation X: -10.5    Camera Rotation Y: 0    Camera Rotation Z: 45.25"" at 0.5,0.921 ", rows)
        Assert.Contains("text ""Zone Name: Downtown    Street Name: Power Street"" at 0.5,0.972 ", rows)
        Assert.Contains("text ""Zone Name: Vinewood    Street Name: Power Street""", Frame(output, 3))
    End Sub

    ''' <summary>
    ''' The player at -20,0,1 sees the adder at 0,10,0.75 at sqrt(20² + 10² + 0.25²) =
    ''' sqrt(500.0625) = 22.36208; the taxi at Y -10 is behind the camera and never labelled.
    ''' </summary>
    <Fact>
    Public Sub ModelHashes_LabelsEntitiesOnScreenAndMarksTheTargetWithAlphaAndAnEffectAtMostEvery250ms()
        Dim output = RunStart("player -20 0 1|camera 0 0 2|turn -5 0 0|vehicle adder 0 10 0.75 0 2 5 1.5|ped a_m_y_hipster_01 -3 12 0.9 0 0.6 0.6 1.8|object prop_box 3 12 0.5 0 1 1 1|vehicle taxi 0 -10 0.75 0 2 5 1.5|" &
                              SelectItem(1) & "wait 300|frame|wait 300|frame|frame|list|turn 0 0 12|frame|list|turn -5 0 0|press F7|frame|press Enter|frame|list|")
        Dim labels = Frame(output, 3)
        Assert.Contains("""Hash: -1216765807 Model: Adder""", labels)
        Assert.Contains("""Hash: 587703123 Model: A_M_Y_Hipster_01""", labels)
        Assert.Contains("Model: NULL""", labels)
        Assert.DoesNotContain("Taxi", output)
        Assert.Equal(4, CountLines(labels, "  text ""V"" at 0.5,"))
        Assert.Contains("""-1216765807   Distance: 22.36208""", labels)
        ' Selection ends at frame 3; after two 300 ms waits frame 5 shows the effect, while frame
        ' 6 follows without a wait, inside 250 ms, and shows none, though the target holds alpha
        ' 200.
        Assert.Contains("effect scr_alien_teleport (scr_rcbarry1) on vehicle 2 adder", Frame(output, 5))
        Assert.DoesNotContain("effect", Frame(output, 6))
        Assert.Contains("vehicle 2 adder at X:0 Y:10 Z:0.75 heading 0 alpha 200", Frame(output, 6))
        ' Turning 12 degrees in frame 7 drops the markers and alpha returns to 255; reopening the
        ' menu in frame 8 still draws them, and unticking in frame 9 leaves 255.
        Assert.DoesNotContain("""V""", Frame(output, 7))
        Assert.Contains("vehicle 2 adder at X:0 Y:10 Z:0.75 heading 0 alpha 255", Frame(output, 7))
        Assert.Contains("  text ""V"" at 0.5,", Frame(output, 8))
        Assert.Contains("vehicle 2 adder at X:0 Y:10 Z:0.75 heading 0 alpha 255", Frame(output, 9))
    End Sub

    <Fact>
    Public Sub TargetInfo_ShowsAVehicleWithItsTurnedBox_TheGroundAsOtherMap_NothingButTheCrosshair()
        ' Heading 90 swaps the adder's 2 by 5 footprint, so its box spans X -2.5..2.5 and Y 9..11;
        ' the 20 lines are the box's 12 edges plus 8 running from the centre to the corners.
        Dim output = RunStart("player -20 0 1|camera 0 0 1|vehicle adder 0 10 0.75 90 2 5 1.5|" & SelectItem(2) & "turn -30 0 0|frame|turn 30 0 0|frame|")
        Dim vehicle = Frame(output, 4)
        Assert.Contains("""Vehicle"" at 0.5,0.52 ", vehicle)
        Assert.Contains("""Model Hash: -1216765807""", vehicle)
        Assert.Contains("""Entity Pos: X:0 Y:10 Z:0.75""", vehicle)
        Assert.Equal(20, CountLines(vehicle, "  line "))
        Assert.Contains("line -2.5,9,1.5 -> -2.5,11,1.5 colour 255,255,255,255", vehicle)
        Assert.Contains("line 0,10,0.75 -> 2.5,9,0 colour", vehicle)
        Assert.Contains("""Hit coord. Pos: X:0 Y:9 Z:1"" at 0.5,0.64 ", vehicle)
        ' Pitching 30 degrees down from height 1 meets the ground at Y = 1/tan 30 = 1.732051, and
        ' sqrt(20² + 1.732051²) = 20.07486 is the 2D distance to the player at -20,0.
        Dim ground = Frame(output, 5)
        Assert.Contains("""Other/Map"" at 0.5,0.52 ", ground)
        Assert.Contains("""Hit coord. Pos: X:0 Y:1.732051 Z:0"" at 0.5,0.54 ", ground)
        Assert.Contains("""Hit coord. 2D Dist to player: 20.0748596191406""", ground)
        Assert.DoesNotContain(" line ", ground)
        ' Pitching up hits nothing, so only the crosshair remains.
        Assert.Equal("frame 6" & vbLf & "  text ""+"" at 0.5,0.5 scale 0.3 colour 255,255,255,255 font 0 align center style shadow" & vbLf, Frame(output, 6))
    End Sub

    <Fact>
    Public Sub PedClothes_ShowsThePedsComponentsAndProps_NoRowsForAVehicle()
        ' Entity 1 is the player, so the ped is 2: "component 2 0 3 1" sets slot 0 to drawable 3,
        ' texture 1, shown as Face, and unset prop slot 1 reads -1,-1 as Glasses; moving the
        ' camera to the vehicle in frame 6 removes the rows and the box.
        Dim output = RunStart("player -20 0 1|camera 0 0 1|ped a_m_y_hipster_01 0 10 0.9 0 0.6 0.6 1.8|vehicle adder 20 10 0.75 0 2 5 1.5|component 2 0 3 1|component 2 11 7 2|prop 2 0 5 1|" &
                              SelectItem(3) & "camera 20 0 1|frame|")
        Dim ped = Frame(output, 5)
        Assert.Contains("""A_M_Y_Hipster_01"" at 0.5,", ped)
        Assert.Contains("""Face: 0, 3,1""", ped)
        Assert.Contains("""Hair: 2,0,0""", ped)
        Assert.Contains("""Torso2: 11,7,2""", ped)
        Assert.Contains("""Hats: 0,5,1""", ped)
        Assert.Contains("""Glasses: 1,-1,-1""", ped)
        Assert.Equal(20, CountLines(ped, "  line "))
        Assert.DoesNotContain("Face:", Frame(output, 6))
        Assert.DoesNotContain(" line ", Frame(output, 6))
    End Sub

    <Fact>
    Public Sub VehicleMods_ShowsTheVehiclesOwnRows_StockSlotsMinusOne_BulletproofTyresTrue()
        ' The zentorno is entity 3 and the camera starts facing it; frame 6 ends SelectItem(4),
        ' then moving the camera to the adder gives frame 7 with stock values, while CanTyresBurst
        ' False shows as BulletproofTyres True.
        Dim output = RunStart("player -20 0 1|camera 20 0 1|vehicle adder 0 10 0.75 0 2 5 1.5|vehicle zentorno 20 10 0.75 0 2 5 1.5|set 3 PrimaryColor 12|set 3 CustomPrimaryColor 255,0,10|set 3 NumberPlate DEV 123|" &
                              "set 3 PlateType 2|set 3 CanTyresBurst False|mod 3 0 4|toggle 3 18 on|variation 3 23 on|" & SelectItem(4) & "camera 0 0 1|frame|")
        Dim modded = Frame(output, 6)
        For Each row In {"Zentorno", "PrimaryColor: 12", "CustomPrimaryColor(RGB): 255, 0, 10", "PlateType: 2", "PlateNumber: DEV 123", "Spoiler: 4", "FrontBumper: -1", "Turbo: True",
                         "XenonHeadlights: False", "BulletproofTyres: True", "FrontTireVariation: True", "BackTireVariation: False"}
            Assert.Contains("""" & row & """", modded)
        Next
        Dim stock = Frame(output, 7)
        For Each row In {"Adder", "PrimaryColor: 0", "PlateNumber: ", "Spoiler: -1", "Turbo: False", "BulletproofTyres: False", "FrontTireVariation: False"}
            Assert.Contains("""" & row & """", stock)
        Next
    End Sub

    <Fact>
    Public Sub RemoveTarget_MarksTheEntityUnderTheRayNeverThePlayer_DeleteHeldRemovesIt()
        ' The player at 0,3,1 stands between the camera and the adder, yet no marker line starts
        ' at 0,3; frame 7 marks the adder, holding Delete removes it in frame 8, and the ray then
        ' marks the ped at 0,20 in frame 9 and removes it by frame 10.
        Dim output = RunStart("player 0 3 1|camera 0 0 1|vehicle adder 0 10 0.75 0 2 5 1.5|ped a_m_y_hipster_01 0 20 0.9 0 0.6 0.6 1.8|" & SelectItem(5) & "hold Delete|frame|list|frame|frame|list|")
        Dim marked = Frame(output, 7)
        Assert.Contains("""Select an Object/a Vehicle/a Ped and Press Delete to Remove."" at 0.5,0.972 scale 0.5 colour 255,0,0,255 font 0 align center style outline", marked)
        Assert.Contains("""Target to Remove""", marked)
        Assert.Contains("line 0,10,0.85 -> 0,10,2.15", marked)
        Dim removed = Frame(output, 8)
        Assert.Contains("""Removing..."" at 0.5,0.972 scale 0.3", removed)
        Assert.DoesNotContain("vehicle 2", removed)
        Assert.Contains("ped 3 a_m_y_hipster_01", removed)
        Assert.Contains("line 0,20,1 -> 0,20,2.3", Frame(output, 9))
        Assert.DoesNotContain("Target to Remove", Frame(output, 10))
        Assert.DoesNotContain("ped 3", Frame(output, 10))
        Assert.Contains("ped 1 player_zero", Frame(output, 10))
        Assert.DoesNotContain("line 0,3,", output)
    End Sub
End Class
