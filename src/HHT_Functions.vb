' Provides string helpers for working with hex dumps and resource names. They reverse text,
' reorder the four byte pairs of an eight-digit hex string, space such a string into pairs,
' convert hex text to a Double, and turn map-name prefixes and four-character tag codes into
' display names. The functions share no state and can be called in any order. They cut input with
' Mid and Len, so short input gives a shorter result rather than an error. The lookups return
' Nothing when no case matches.
Imports System.Math

Module HHT_Functions

''' <summary>
''' Builds the result one character at a time, reading from the last character back to the first.
''' For example, "ab12" gives "21ba". On empty input the loop never runs and Nothing is returned.
''' </summary>
Public Function ReverseString(StringHere) As String
    'this function reverses a string horizontally.
    Dim Strung As String
    Dim Count As Integer
    ' Counting down with Step -1 is what reverses the text; the count stops at 1 because Mid
    ' positions start at 1.
    For Count = Len(StringHere) To 1 Step -1
        Strung = Strung & Mid(StringHere, Count, 1)
    Next Count

    ReverseString = Strung
End Function

''' <summary>
''' Reverses the order of the four two-character groups in a hex string while keeping each group
''' intact. For example, "12345678" gives "78563412", and the spaced form "12 34 56 78" gives "78 56
''' 34 12". If the flag compares equal to neither True nor False, neither branch runs and the result
''' is Nothing.
''' </summary>
Public Function SwapEndian(HexIntAsStringHere, IsSpacedTrueOrFalse) As String
    'this function swaps endian of a integer as string.
    If IsSpacedTrueOrFalse = False Then
        Dim Strung1 As String
        Dim Strung2 As String
        Dim Strung3 As String
        Dim Strung4 As String

        ' The unspaced form reads pairs at positions 1, 3, 5 and 7. Mid returns an empty string
        ' past the end, so a six-digit "123456" gives "563412".
        Strung1 = Mid(HexIntAsStringHere, 1, 2)
        Strung2 = Mid(HexIntAsStringHere, 3, 2)
        Strung3 = Mid(HexIntAsStringHere, 5, 2)
        Strung4 = Mid(HexIntAsStringHere, 7, 2)

        SwapEndian = Strung4 & Strung3 & Strung2 & Strung1
    End If

    If IsSpacedTrueOrFalse = True Then
        Dim Strung1 As String
        Dim Strung2 As String
        Dim Strung3 As String
        Dim Strung4 As String

        ' The spaced form expects one separator after each pair, so it reads at 1, 4, 7 and 10 and
        ' skips positions 3, 6 and 9. Whatever character sits in those gaps is dropped, and single
        ' spaces are put back when the result is joined.
        Strung1 = Mid(HexIntAsStringHere, 1, 2)
        Strung2 = Mid(HexIntAsStringHere, 4, 2)
        Strung3 = Mid(HexIntAsStringHere, 7, 2)
        Strung4 = Mid(HexIntAsStringHere, 10, 2)
        SwapEndian = Strung4 & " " & Strung3 & " " & Strung2 & " " & Strung1
    End If
End Function

''' <summary>
''' Splits an unspaced eight-digit hex string into four pairs joined by single spaces. For example,
''' "12345678" becomes "12 34 56 78", which is the layout the spaced branch of SwapEndian reads. If
''' the input is short, the missing pairs come out empty but their spaces are still added.
''' </summary>
Public Function SpaceInt(HexIntAsStringHere) As String
    Dim Strung1 As String
    Dim Strung2 As String
    Dim Strung3 As String
    Dim Strung4 As String

    Strung1 = Mid(HexIntAsStringHere, 1, 2)
    Strung2 = Mid(HexIntAsStringHere, 3, 2)
    Strung3 = Mid(HexIntAsStringHere, 5, 2)
    Strung4 = Mid(HexIntAsStringHere, 7, 2)
    SpaceInt = Strung1 & " " & Strung2 & " " & Strung3 & " " & Strung4
End Function

''' <summary>
''' Maps a map file name to a display name by testing its start against each known prefix in turn.
''' No listed prefix begins another, so at most one test matches, and text after the prefix, such as
''' a file extension, is ignored. A name that matches nothing returns Nothing.
''' </summary>
Public Function DefineMapName(MapName) As String
    ' Taking the first Len(prefix) characters makes each test a prefix check. A name shorter than
    ' the prefix gives a shorter string, so the test fails.
    If Mid(MapName, 1, Len("a10")) = "a10" Then
        DefineMapName = "Pillar of Autumn"
    End If
    If Mid(MapName, 1, Len("a30")) = "a30" Then
        DefineMapName = "Halo"
    End If
    If Mid(MapName, 1, Len("a50")) = "a50" Then
        DefineMapName = "Truth and Reconciliation"
    End If
    If Mid(MapName, 1, Len("b30")) = "b30" Then
        DefineMapName = "Silent Cartographer"
    End If
    If Mid(MapName, 1, Len("b40")) = "b40" Then
        DefineMapName = "Assault on the Control Room"
    End If
    If Mid(MapName, 1, Len("c10")) = "c10" Then
        DefineMapName = "Guilty Spark"
    End If
    If Mid(MapName, 1, Len("c20")) = "c20" Then
        DefineMapName = "Library"
    End If
    If Mid(MapName, 1, Len("c40")) = "c40" Then
        DefineMapName = "Two Betrayals"
    End If
    If Mid(MapName, 1, Len("d20")) = "d20" Then
        DefineMapName = "Keyes"
    End If
    If Mid(MapName, 1, Len("d40")) = "d40" Then
        DefineMapName = "The Maw"
    End If
    If Mid(MapName, 1, Len("beavercreek")) = "beavercreek" Then
        DefineMapName = "Battle Creek"
    End If
    If Mid(MapName, 1, Len("bloodgulch")) = "bloodgulch" Then
        DefineMapName = "Blood Gulch"
    End If
    If Mid(MapName, 1, Len("boardingaction")) = "boardingaction" Then
        DefineMapName = "Boarding Action"
    End If
    If Mid(MapName, 1, Len("carousel")) = "carousel" Then
        DefineMapName = "Derelict"
    End If
    If Mid(MapName, 1, Len("chillout")) = "chillout" Then
        DefineMapName = "Chill Out"
    End If
    If Mid(MapName, 1, Len("damnation")) = "damnation" Then
        DefineMapName = "Damnation"
    End If
    If Mid(MapName, 1, Len("hangemhigh")) = "hangemhigh" Then
        DefineMapName = "Hang 'em High"
    End If
    If Mid(MapName, 1, Len("longest")) = "longest" Then
        DefineMapName = "Longest"
    End If
    If Mid(MapName, 1, Len("prisoner")) = "prisoner" Then
        DefineMapName = "Prisoner"
    End If
    If Mid(MapName, 1, Len("putput")) = "putput" Then
        DefineMapName = "Chiron TL34"
    End If
    If Mid(MapName, 1, Len("ratrace")) = "ratrace" Then
        DefineMapName = "Rat Race"
    End If
    If Mid(MapName, 1, Len("sidewinder")) = "sidewinder" Then
        DefineMapName = "Sidewinder"
    End If
    If Mid(MapName, 1, Len("wizard")) = "wizard" Then
        DefineMapName = "Wizard"
    End If
    If Mid(MapName, 1, Len("deathisland")) = "deathisland" Then
        DefineMapName = "Death Island"
    End If
    If Mid(MapName, 1, Len("dangercanyon")) = "dangercanyon" Then
        DefineMapName = "Danger Canyon"
    End If
    If Mid(MapName, 1, Len("gephyrophobia")) = "gephyrophobia" Then
        DefineMapName = "Gephyrophobia"
    End If
    If Mid(MapName, 1, Len("timberland")) = "timberland" Then
        DefineMapName = "Timberland"
    End If
    If Mid(MapName, 1, Len("icefields")) = "icefields" Then
        DefineMapName = "Ice Fields"
    End If
    If Mid(MapName, 1, Len("infinity")) = "infinity" Then
        DefineMapName = "Infinity"
    End If
    ' Only two characters are checked here, so any name beginning with "ui" maps to this entry.
    If Mid(MapName, 1, Len("ui")) = "ui" Then
        DefineMapName = "User Interface"
    End If
End Function

''' <summary>
''' Maps a tag code to a readable type name by comparing the whole string with each known code. A
''' code must therefore be passed with exactly its four characters. Unknown codes return Nothing.
''' </summary>
Public Function DefineTagType(TagType) As String
    If TagType = "bitm" Then
        DefineTagType = "Bitmap"
    End If
    If TagType = "snd!" Then
        DefineTagType = "Sound"
    End If
    If TagType = "lsnd" Then
        DefineTagType = "Looping Sound"
    End If
    If TagType = "weap" Then
        DefineTagType = "Weapon"
    End If
    If TagType = "vehi" Then
        DefineTagType = "Vehicle"
    End If
    If TagType = "mode" Then
        DefineTagType = "Model(Xbox)"
    End If
    If TagType = "mod2" Then
        DefineTagType = "Model (PC)"
    End If
    If TagType = "proj" Then
        DefineTagType = "Projectile"
    End If
    If TagType = "lens" Then
        DefineTagType = "Lens"
    End If
    If TagType = "scnr" Then
        DefineTagType = "Scenario"
    End If
    If TagType = "ssce" Then
        DefineTagType = "Sound Scenario"
    End If
    If TagType = "snde" Then
        DefineTagType = "Sound Environment"
    End If
    If TagType = "obje" Then
        DefineTagType = "Object"
    End If
    If TagType = "unit" Then
        DefineTagType = "Unit"
    End If
    If TagType = "bipd" Then
        DefineTagType = "Biped"
    End If
    If TagType = "item" Then
        DefineTagType = "Item"
    End If
    If TagType = "eqip" Then
        DefineTagType = "Equipment"
    End If
    If TagType = "garb" Then
        DefineTagType = "Garbage"
    End If
    If TagType = "scen" Then
        DefineTagType = "Scenery"
    End If
    If TagType = "devi" Then
        DefineTagType = "Device"
    End If
    If TagType = "mach" Then
        DefineTagType = "Machine"
    End If
    If TagType = "ctrl" Then
        DefineTagType = "Control"
    End If
    If TagType = "lifi" Then
        DefineTagType = "Light Fixture"
    End If
    If TagType = "plac" Then
        DefineTagType = "Placeholder"
    End If
    If TagType = "shdr" Then
        DefineTagType = "Shader"
    End If
    If TagType = "ustr" Then
        DefineTagType = "Unicode String List"
    End If
    If TagType = "sbsp" Then
        DefineTagType = "Structure BSP"
    End If
    If TagType = "mply" Then
        DefineTagType = "Multiplayer Scenario"
    End If
    If TagType = "itmc" Then
        DefineTagType = "Item Collection"
    End If
    ' This code, like "sky " and "fog " below, ends in a space. A value with that trailing space
    ' trimmed off will not match.
    If TagType = "hmt " Then
        DefineTagType = "HUD Message Text"
    End If
    If TagType = "trak" Then
        DefineTagType = "Track"
    End If
    If TagType = "actr" Then
        DefineTagType = "Actor"
    End If
    If TagType = "actv" Then
        DefineTagType = "Actor Variant"
    End If
    If TagType = "antr" Then
        DefineTagType = "Animation Trigger"
    End If
    If TagType = "sky " Then
        DefineTagType = "Sky"
    End If
    If TagType = "grhi" Then
        DefineTagType = "Grenade HUD Interface"
    End If
    If TagType = "unhi" Then
        DefineTagType = "Unit HUD Interface"
    End If
    If TagType = "wphi" Then
        DefineTagType = "Weapon HUD Interface"
    End If
    If TagType = "coll" Then
        DefineTagType = "Collision Model"
    End If
    If TagType = "cont" Then
        DefineTagType = "Contrail"
    End If
    If TagType = "deca" Then
        DefineTagType = "Decal"
    End If
    If TagType = "effe" Then
        DefineTagType = "Effect"
    End If
    If TagType = "part" Then
        DefineTagType = "Particle"
    End If
    If TagType = "pctl" Then
        DefineTagType = "Particle System"
    End If
    If TagType = "rain" Then
        DefineTagType = "Weather Particle"
    End If
    If TagType = "matg" Then
        DefineTagType = "Game Globals"
    End If
    If TagType = "hud#" Then
        DefineTagType = "HUD Number"
    End If
    If TagType = "hudg" Then
        DefineTagType = "HUD Globals"
    End If
    If TagType = "jpt!" Then
        DefineTagType = "Damage"
    End If
    If TagType = "ligh" Then
        DefineTagType = "Light"
    End If
    If TagType = "glw!" Then
        DefineTagType = "Glow"
    End If
    If TagType = "mgs2" Then
        DefineTagType = "Light Volume"
    End If
    If TagType = "phys" Then
        DefineTagType = "Physics"
    End If
    If TagType = "pphy" Then
        DefineTagType = "Point Physics"
    End If
    If TagType = "fog " Then
        DefineTagType = "Fog"
    End If
    If TagType = "wind" Then
        DefineTagType = "Wind"
    End If
    If TagType = "senv" Then
        DefineTagType = "Shader Environment"
    End If
    If TagType = "dobc" Then
        DefineTagType = "Detail Object Collection"
    End If
    If TagType = "font" Then
        DefineTagType = "Font"
    End If
    If TagType = "udlg" Then
        DefineTagType = "Dialog"
    End If
    If TagType = "soso" Then
        DefineTagType = "Shader Model"
    End If
    If TagType = "sotr" Then
        DefineTagType = "Shader Transparency"
    End If
    If TagType = "swat" Then
        DefineTagType = "Shader Water"
    End If
    If TagType = "spla" Then
        DefineTagType = "Shader Plasma"
    End If
    If TagType = "smet" Then
        DefineTagType = "Shader Metal"
    End If
    If TagType = "sgla" Then
        DefineTagType = "Shader Glass"
    End If
    If TagType = "schi" Then
        DefineTagType = "Shader Transparency Variant"
    End If
    If TagType = "scex" Then
        DefineTagType = "Shader Variant Extended"
    End If
    If TagType = "tagc" Then
        DefineTagType = "Tag Collection"
    End If
    If TagType = "foot" Then
        DefineTagType = "Material Effect"
    End If
    If TagType = "ant!" Then
        DefineTagType = "Antenna"
    End If
    If TagType = "str#" Then
        DefineTagType = "Strings"
    End If
    If TagType = "colo" Then
        DefineTagType = "Color Group"
    End If
    If TagType = "flag" Then
        DefineTagType = "Flag"
    End If
    If TagType = "metr" Then
        DefineTagType = "Meter"
    End If
    If TagType = "devc" Then
        DefineTagType = "PC Device Default"
    End If
    ' This code has no longer name and is returned as it stands.
    If TagType = "DeLa" Then
        DefineTagType = "DeLa"
    End If
    If TagType = "Soul" Then
        DefineTagType = "UI Item Collection"
    End If
    If TagType = "elec" Then
        DefineTagType = "Lightning"
    End If
    If TagType = "vcky" Then
        DefineTagType = "Virtual Keyboard"
    End If
    ' A code made of four characters of code 255 is reported as having no type.
    If TagType = ChrW(255) & ChrW(255) & ChrW(255) & ChrW(255) Then
        DefineTagType = "None"
    End If
End Function

Public Function MeShow()
End Function

''' <summary>
''' Converts hex text to a Double using Horner's method: each digit is added to the running total,
''' and the total is multiplied by 16 before the next digit. For example, "1A" gives (0+1)*16 = 16,
''' then 16+10 = 26. Empty input returns 0.
''' </summary>
Public Function HexToDec#(strdata)
    Dim t As String
    Dim UpperDigit As String
    ' The upper bound is read once when the loop starts, so removing characters from strdata
    ' inside the loop does not shorten it.
    For i As Integer = 1 To Len(strdata)
        ' Always takes the leftmost remaining character; the line that drops it from strdata comes
        ' after the digit value is found.
        t = Left(strdata, 1)
        UpperDigit = UCase(t)

        ' Letters A to F in either case become 10 to 15. Any other character is left as text for
        ' Val, so a decimal digit keeps its value and a character that is not a digit gives 0.
        Select Case (UpperDigit)
            Case "F"
                t = 15
            Case "E"
                t = 14
            Case "D"
                t = 13
            Case "C"
                t = 12
            Case "B"
                t = 11
            Case "A"
                t = 10
        End Select
        strdata = Right(strdata, Len(strdata) - 1)
        ' Once the last character has been removed, its value is added without multiplying. The
        ' total then ends as the sum of each digit times 16 raised to its position from the right.
        If Len(strdata) = 0 Then HexToDec = HexToDec + Val(t) Else HexToDec = (HexToDec + Val(t)) * 16
    Next
End Function

End Module
