' Opens an uncompressed map file, reads its header and its 32-byte tag index entries, and lists
' the tags grouped by four-character class in trwTags. Most helpers reopen HaloMap.MapFile on
' every call, seek to IndexOffset + (TagNumber - 1) * &H20 plus a field offset, and subtract
' HaloMap.Magic from stored pointers to get file offsets. Selecting a tag fills TagInfo, and the
' save, inject, swap and edit handlers then act on it. The Idents and Tags arrays are filled while
' listing, so they must be current before LocateByID or LocateByTagClassAndFilename is used. Meta
' is exported with a .data sidecar of pointer and dependency records, which lets injection rebase
' pointers to the target tag's meta offset.
Option Strict Off
Option Explicit On
Imports System.ComponentModel
Imports System.IO

Public Class frmMain
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    ''' <summary>
    ''' Tags and Idents are parallel 1-based arrays with NOTS + 1 slots, filled each time a map is
    ''' listed. Tags(n) keeps the class and name of index entry n and Idents(n) keeps its ident.
    ''' Slot 0 stays unused.
    ''' </summary>
    Public Tags() As FileNTag
    Public Idents() As Integer
    ''' <summary>
    ''' True while the Tag Editor panel is shown. It decides whether selecting a tag scans its
    ''' dependencies or builds an XMLLib editor for it.
    ''' </summary>
    Public EditingMode As Boolean
    ''' <summary>
    ''' Header values of the open map (offsets, Magic, tag count, length), shared by every reader
    ''' and writer in the form.
    ''' </summary>
    Public HaloMap As HaloMapStruct
    ''' <summary>
    ''' Details of the selected tag. Resetting it to Nothing leaves TagNumber at 0, which makes the
    ''' save, inject and tag-save handlers return at once.
    ''' </summary>
    Public TagInfo As TagInfoStruct
    ''' <summary>
    ''' Late-bound editor control. It is set only when editing mode produces an XMLLib.XMLGUI that
    ''' reports it handles the tag's class.
    ''' </summary>
    Public GUI
    Public lasttag As String
    ''' <summary>
    ''' Set only around the DoEvents call in IsTag. While it is True, trwTags_BeforeSelect cancels
    ''' tree selection, so clicks pumped during a scan can't switch TagInfo in the middle of that
    ''' scan.
    ''' </summary>
    Public Scanning As Boolean

    ''' <summary>
    ''' Entry point. Windows Forms needs the STA threading model for its dialogs, and Run keeps the
    ''' message loop alive until this form closes.
    ''' </summary>
    <STAThread()> Public Shared Sub Main()
        System.Windows.Forms.Application.Run(New frmMain)
    End Sub

    ''' <summary>
    ''' Maps the version byte read at offset 4 to a display label. Any value other than 5 or 7
    ''' leaves MapSystem as it was.
    ''' </summary>
    Public Function GetMapSystem()
        If HaloMap.MapVersion = 5 Then
            HaloMap.MapSystem = "Xbox"
        End If
        If HaloMap.MapVersion = 7 Then
            HaloMap.MapSystem = "PC"
        End If
    End Function

    ''' <summary>
    ''' Maps the type byte read at &amp;H60 to a label. Values outside 0 to 2 leave MapType
    ''' unchanged.
    ''' </summary>
    Public Function GetMapType()
        If HaloMap.MapTypeNum = 0 Then
            HaloMap.MapType = "Campaign Map"
        End If
        If HaloMap.MapTypeNum = 1 Then
            HaloMap.MapType = "Multiplayer Map"
        End If
        If HaloMap.MapTypeNum = 2 Then
            HaloMap.MapType = "User Interface"
        End If
    End Function


    ''' <summary>
    ''' Reads the meta pointer at entry offset &amp;H14 and subtracts Magic to get a file offset.
    ''' Example: TagNumber 3 seeks to IndexOffset + 2 * &amp;H20 + &amp;H14 = IndexOffset + 84. If
    ''' that field holds Magic + 0x5000, the result is 0x5000, returned as a string.
    ''' </summary>
    Public Function GetMetaOffset(ByVal TagNumber) As String
        Dim reader As BinaryReader
        Dim fs As New FileStream(HaloMap.MapFile, FileMode.Open)
        reader = New BinaryReader(fs)
        reader.BaseStream.Seek(HaloMap.IndexOffset + ((TagNumber - 1) * &H20) + &H14, SeekOrigin.Begin)
        GetMetaOffset = reader.ReadInt32() - HaloMap.Magic
        reader.Close()
        fs.Close()
        reader = Nothing
        fs = Nothing
    End Function

    ''' <summary>
    ''' Size is the gap up to the next entry's meta offset, so it relies on metas lying in index
    ''' order. The last tag runs to the end of the file. Example: tag 4 at 0x2000 and tag 5 at
    ''' 0x2400 give 0x400 = 1024 bytes.
    ''' </summary>
    Public Function GetMetaSize(ByVal TagNumber) As Integer
        If TagNumber <> HaloMap.NOTS Then
            GetMetaSize = CDbl(GetMetaOffset(TagNumber + 1)) - CDbl(GetMetaOffset(TagNumber))
        Else
            GetMetaSize = HaloMap.MapLength - CDbl(GetMetaOffset(TagNumber))
        End If
    End Function

    ''' <summary>
    ''' Reads the 32-bit ident at entry offset &amp;HC. Unlike the meta pointer, it is returned raw,
    ''' with no Magic adjustment.
    ''' </summary>
    Public Function GetIdent(ByVal TagNumber) As String
        Dim reader As BinaryReader
        Dim fs As New FileStream(HaloMap.MapFile, FileMode.Open)
        reader = New BinaryReader(fs)
        reader.BaseStream.Seek(HaloMap.IndexOffset + ((TagNumber - 1) * &H20) + &HC, SeekOrigin.Begin)
        GetIdent = reader.ReadInt32()
        reader.Close()
        fs.Close()
        reader = Nothing
        fs = Nothing
    End Function

    ''' <summary>
    ''' Computes the file offset of the meta pointer field that GetMetaOffset and GetSwapValue read,
    ''' without opening the file.
    ''' </summary>
    Public Function GetSwapOffset(ByVal TagNumber) As String
        GetSwapOffset = HaloMap.IndexOffset + ((TagNumber - 1) * &H20) + &H14
    End Function

    ''' <summary>
    ''' Returns the stored meta pointer itself, before Magic is subtracted, for display in lblValue.
    ''' </summary>
    Public Function GetSwapValue(ByVal TagNumber) As String
        Dim reader As BinaryReader
        Dim fs As New FileStream(HaloMap.MapFile, FileMode.Open)
        reader = New BinaryReader(fs)
        reader.BaseStream.Seek(HaloMap.IndexOffset + ((TagNumber - 1) * &H20) + &H14, SeekOrigin.Begin)
        GetSwapValue = reader.ReadInt32()
        reader.Close()
        fs.Close()
        reader = Nothing
        fs = Nothing
    End Function

    ''' <summary>
    ''' Reads the first class code of the entry, at offset 0, as four characters and passes them
    ''' through ReverseString. The result is the form compared elsewhere against names such as bitm.
    ''' </summary>
    Public Function GetTagType1(ByVal TagNumber) As String
        Dim reader As BinaryReader
        Dim fs As New FileStream(HaloMap.MapFile, FileMode.Open)
        reader = New BinaryReader(fs)
        reader.BaseStream.Seek(HaloMap.IndexOffset + ((TagNumber - 1) * 32), SeekOrigin.Begin)
        ' Bytes are read one at a time and converted with Chr, so each byte becomes one character.
        GetTagType1 = ReverseString(Chr(reader.ReadByte()) & Chr(reader.ReadByte()) & Chr(reader.ReadByte()) & Chr(reader.ReadByte()))
        reader.Close()
        fs.Close()
        reader = Nothing
        fs = Nothing
    End Function

    ''' <summary>
    ''' Second class code, at entry offset 4, read the same way as in GetTagType1.
    ''' </summary>
    Public Function GetTagType2(ByVal TagNumber) As String
        Dim reader As BinaryReader
        Dim fs As New FileStream(HaloMap.MapFile, FileMode.Open)
        reader = New BinaryReader(fs)
        reader.BaseStream.Seek(HaloMap.IndexOffset + ((TagNumber - 1) * &H20) + &H4, SeekOrigin.Begin)
        GetTagType2 = ReverseString(Chr(reader.ReadByte()) & Chr(reader.ReadByte()) & Chr(reader.ReadByte()) & Chr(reader.ReadByte()))
        reader.Close()
        fs.Close()
        reader = Nothing
        fs = Nothing
    End Function

    ''' <summary>
    ''' Third class code, at entry offset 8, read the same way as in GetTagType1.
    ''' </summary>
    Public Function GetTagType3(ByVal TagNumber) As String
        Dim reader As BinaryReader
        Dim fs As New FileStream(HaloMap.MapFile, FileMode.Open)
        reader = New BinaryReader(fs)
        reader.BaseStream.Seek(HaloMap.IndexOffset + ((TagNumber - 1) * &H20) + &H8, SeekOrigin.Begin)
        GetTagType3 = ReverseString(Chr(reader.ReadByte()) & Chr(reader.ReadByte()) & Chr(reader.ReadByte()) & Chr(reader.ReadByte()))
        reader.Close()
        fs.Close()
        reader = Nothing
        fs = Nothing
    End Function

    ''' <summary>
    ''' Follows the name pointer at entry offset &amp;H10, subtracts Magic, and collects bytes up to
    ''' the first zero. An empty name leaves temp unassigned, which VB treats as an empty string.
    ''' </summary>
    Public Function GetFilename(ByVal TagNumber)
        Dim reader As BinaryReader
        Dim fs As New FileStream(HaloMap.MapFile, FileMode.Open)
        Dim temp As String
        Dim bytetoconvert As Byte
        reader = New BinaryReader(fs)
        reader.BaseStream.Seek(HaloMap.IndexOffset + ((TagNumber - 1) * &H20) + &H10, SeekOrigin.Begin)
        Dim tval As Double
        tval = reader.ReadInt32()
        tval = tval - HaloMap.Magic
        ' The stored name pointer is an address in Magic's space; subtracting Magic gives where
        ' the string sits in the file.
        reader.BaseStream.Seek(tval, SeekOrigin.Begin)
        bytetoconvert = 1
        While bytetoconvert <> 0
            bytetoconvert = reader.ReadByte()
            If bytetoconvert <> 0 Then
                temp = temp & Chr(bytetoconvert)
            End If
        End While
        GetFilename = temp
        reader.Close()
        fs.Close()
        reader = Nothing
        fs = Nothing
    End Function

    ''' <summary>
    ''' Input that is not exactly four characters is ignored. ReverseString is applied before
    ''' writing, mirroring GetTagType1, and the bytes go straight to the stream through BaseStream.
    ''' </summary>
    Public Function SetTagType1(ByVal TagNumber, ByVal TagTypeData) As String
        If Len(TagTypeData) <> 4 Then Exit Function
        Dim reader As BinaryReader
        Dim fs As New FileStream(HaloMap.MapFile, FileMode.Open)
        reader = New BinaryReader(fs)
        reader.BaseStream.Seek(HaloMap.IndexOffset + ((TagNumber - 1) * &H20), SeekOrigin.Begin)
        TagTypeData = ReverseString(TagTypeData)
        reader.BaseStream.WriteByte(Asc(Mid(TagTypeData, 1, 1)))
        reader.BaseStream.WriteByte(Asc(Mid(TagTypeData, 2, 1)))
        reader.BaseStream.WriteByte(Asc(Mid(TagTypeData, 3, 1)))
        reader.BaseStream.WriteByte(Asc(Mid(TagTypeData, 4, 1)))
        reader.Close()
        fs.Close()
        reader = Nothing
        fs = Nothing
    End Function

    ''' <summary>
    ''' Same as SetTagType1, but for the class code at entry offset 4.
    ''' </summary>
    Public Function SetTagType2(ByVal TagNumber, ByVal TagTypeData) As String
        If Len(TagTypeData) <> 4 Then Exit Function
        Dim reader As BinaryReader
        Dim fs As New FileStream(HaloMap.MapFile, FileMode.Open)
        reader = New BinaryReader(fs)
        reader.BaseStream.Seek(HaloMap.IndexOffset + ((TagNumber - 1) * &H20) + &H4, SeekOrigin.Begin)
        TagTypeData = ReverseString(TagTypeData)
        reader.BaseStream.WriteByte(Asc(Mid(TagTypeData, 1, 1)))
        reader.BaseStream.WriteByte(Asc(Mid(TagTypeData, 2, 1)))
        reader.BaseStream.WriteByte(Asc(Mid(TagTypeData, 3, 1)))
        reader.BaseStream.WriteByte(Asc(Mid(TagTypeData, 4, 1)))
        reader.Close()
        fs.Close()
        reader = Nothing
        fs = Nothing
    End Function

    ''' <summary>
    ''' Same as SetTagType1, but for the class code at entry offset 8.
    ''' </summary>
    Public Function SetTagType3(ByVal TagNumber, ByVal TagTypeData) As String
        If Len(TagTypeData) <> 4 Then Exit Function
        Dim reader As BinaryReader
        Dim fs As New FileStream(HaloMap.MapFile, FileMode.Open)
        reader = New BinaryReader(fs)
        reader.BaseStream.Seek(HaloMap.IndexOffset + ((TagNumber - 1) * &H20) + &H8, SeekOrigin.Begin)
        TagTypeData = ReverseString(TagTypeData)
        reader.BaseStream.WriteByte(Asc(Mid(TagTypeData, 1, 1)))
        reader.BaseStream.WriteByte(Asc(Mid(TagTypeData, 2, 1)))
        reader.BaseStream.WriteByte(Asc(Mid(TagTypeData, 3, 1)))
        reader.BaseStream.WriteByte(Asc(Mid(TagTypeData, 4, 1)))
        reader.Close()
        fs.Close()
        reader = Nothing
        fs = Nothing
    End Function

    ''' <summary>
    ''' Overwrites the name in place, at the address the entry's name pointer gives. Exactly MaxLen
    ''' bytes are written, so the name can't grow past its original slot.
    ''' </summary>
    Public Function SetFilename(ByVal TagNumber, ByVal Text, ByVal LenOfT, ByVal MaxLen)
        Dim reader As BinaryReader
        Dim fs As New FileStream(HaloMap.MapFile, FileMode.Open)
        reader = New BinaryReader(fs)
        reader.BaseStream.Seek(HaloMap.IndexOffset + ((TagNumber - 1) * &H20) + &H10, SeekOrigin.Begin)
        Dim tval As Double
        Dim counta As Integer
        tval = reader.ReadInt32()
        tval = tval - HaloMap.Magic
        reader.BaseStream.Seek(tval, SeekOrigin.Begin)
        ' Shorter text is padded with null characters up to MaxLen. Example: MaxLen 7 and Text
        ' "xyz" write x, y, z and then four zero bytes. The terminator that followed the old name
        ' is left as it is.
        If LenOfT <> MaxLen Then
            While Len(Text) <> MaxLen
                If Len(Text) < MaxLen Then
                    Text = Text & vbNullChar
                End If
            End While
        End If
        For counta = 1 To MaxLen
            reader.BaseStream.WriteByte(Asc(Mid(Text, counta, 1)))
        Next counta
        reader.Close()
        fs.Close()
        reader = Nothing
        fs = Nothing
    End Function
#Region "Meta Swapping (To view Meta)"

    ''' <summary>
    ''' Returns the whole text file at once; it is used to load the .data sidecar.
    ''' </summary>
    Public Function ReadFile(ByVal Filename) As String
        Dim objReader As StreamReader
        objReader = System.IO.File.OpenText(Filename)
        ReadFile = objReader.ReadToEnd()
        objReader.Close()
    End Function

    ''' <summary>
    ''' Replays a .data sidecar after injection. Each line is split on the pipe character: field 1
    ''' is an offset within the meta, field 2 is the stored relative target or the filename, and
    ''' field 3 is the class.
    ''' </summary>
    Public Function FixReflexives(ByVal Filename) As String
        Dim writer As BinaryWriter
        Dim fs As New FileStream(HaloMap.MapFile, FileMode.Open)
        writer = New BinaryWriter(fs)
        Dim strSplit() As String
        Dim temp As Integer
        Dim d As String = ReadFile(Filename)
        Dim strReflexives() As String = Split(d, vbCrLf)
        Dim ctrReflexives As Integer
        ' Stops one short of UBound because the sidecar ends with CRLF, which leaves an empty last
        ' element after Split.
        For ctrReflexives = LBound(strReflexives) To UBound(strReflexives) - 1
            strSplit = Split(strReflexives(ctrReflexives), "|")
            If strSplit(0) = "Reflexive" Then
                ' Reflexive pointers are rebased onto the current tag. Example: relative 0x80 with
                ' MetaOffset 0x1000 becomes Magic + 0x1080, written at MetaOffset + field 1.
                writer.BaseStream.Seek(Val(strSplit(1)) + TagInfo.MetaOffset, SeekOrigin.Begin)
                temp = CInt(Val(strSplit(2)) + TagInfo.MetaOffset + HaloMap.Magic)
                writer.Write(temp)
            ElseIf strSplit(0) = "Dependency" Then
                Dim intTagIndex As Integer
                ' Dependencies are resolved again by class and filename, because idents in the
                ' target map need not match those of the source map. Entries that match no tag are
                ' left untouched.
                intTagIndex = LocateByTagClassAndFilename(strSplit(3), strSplit(2))
                If intTagIndex > 0 Then
                    writer.BaseStream.Seek(Val(strSplit(1)) + TagInfo.MetaOffset, SeekOrigin.Begin)
                    ' The new dependency ident comes from the cached Idents array of the map that
                    ' is open now.
                    temp = Me.Idents(intTagIndex)
                    writer.Write(temp)
                End If
            End If
        Next ctrReflexives
        writer.Close()
        fs.Close()
        writer = Nothing
        fs = Nothing
    End Function
    ''' <summary>
    ''' Selects each item in turn until its text equals Tag. Without a match the last item stays
    ''' selected, and after listing that is the four-character Chr(255) entry added last.
    ''' </summary>
    Public Function FindTag1(ByVal Tag)
        Dim counta As Integer = 0
        While counta <= comT1.Items.Count - 1
            comT1.SelectedIndex = counta
            If comT1.Text = Tag Then
                Exit While
            End If
            counta = counta + 1
        End While
    End Function
    ''' <summary>
    ''' Same search as FindTag1, run on comT2.
    ''' </summary>
    Public Function FindTag2(ByVal Tag)
        Dim counta As Integer = 0
        While counta <= comT2.Items.Count - 1
            comT2.SelectedIndex = counta
            If comT2.Text = Tag Then
                Exit While
            End If
            counta = counta + 1
        End While
    End Function
    ''' <summary>
    ''' Same search as FindTag1, run on comT3.
    ''' </summary>
    Public Function FindTag3(ByVal Tag)
        Dim counta As Integer = 0
        While counta <= comT3.Items.Count - 1
            comT3.SelectedIndex = counta
            If comT3.Text = Tag Then
                Exit While
            End If
            counta = counta + 1
        End While
    End Function
    ''' <summary>
    ''' Writes the .data sidecar for a meta file that GetMeta has already dumped, taking the meta's
    ''' offset and size from TagInfo. SaveReflexiveFile does the same from explicit arguments.
    ''' </summary>
    Public Function CheckMeta(ByVal Filename, ByVal Filename2)
        Dim reader As BinaryReader
        Dim fs As New FileStream(Filename, FileMode.Open)
        reader = New BinaryReader(fs)

        Dim TempVal As Integer
        Dim DependencyNumber As Integer
        ' CreateText replaces any earlier sidecar with the same name.
        Dim SW As StreamWriter = System.IO.File.CreateText(Filename2)
        SW.NewLine = vbCrLf
        Dim counta As Integer
        ' Visits every aligned 4-byte word: MetaSize 1024 gives 0 To 255. With MetaSize 0 the
        ' bound is -1, so nothing is scanned.
        For counta = 0 To ((TagInfo.MetaSize - 4) / 4)
            reader.BaseStream.Seek(counta * 4, SeekOrigin.Begin)
            TempVal = reader.ReadInt32()
            ' A word counts as a pointer when, after subtracting Magic, it lands strictly inside
            ' this tag's meta. The record keeps the word's position in the file and its target
            ' relative to MetaOffset.
            If (TempVal - HaloMap.Magic > TagInfo.MetaOffset) And (TempVal - HaloMap.Magic < TagInfo.MetaOffset + TagInfo.MetaSize) Then
                SW.WriteLine("Reflexive|" & reader.BaseStream.Position - 4 & "|" & (CDbl(TempVal) - CDbl(TagInfo.MetaOffset) - CDbl(HaloMap.Magic)))
            Else
                reader.BaseStream.Seek(counta * 4, SeekOrigin.Begin)
                Dim temp As String
                ' Otherwise the word is tested as a class code, and a dependency's ident sits 12
                ' bytes further on. The recorded position, Position - 4, is that ident's offset.
                temp = Chr(reader.ReadByte()) & Chr(reader.ReadByte()) & Chr(reader.ReadByte()) & Chr(reader.ReadByte())
                If IsTag(ReverseString(temp)) = True Then
                    reader.BaseStream.Seek(counta * 4 + 12, SeekOrigin.Begin)
                    TempVal = reader.ReadInt32()
                    DependencyNumber = LocateByID(TempVal)
                    If DependencyNumber > 0 Then
                        SW.WriteLine("Dependency|" & reader.BaseStream.Position - 4 & "|" & GetFilename(DependencyNumber) & "|" & GetTagType1(DependencyNumber))
                    End If
                End If
            End If
        Next counta
        SW.Flush()
        SW.Close()
        reader.Close()
        fs.Close()
        reader = Nothing
        fs = Nothing
    End Function

    ''' <summary>
    ''' Copies a .meta file over the selected tag's meta. A larger file is refused and a message
    ''' string is returned. On success nothing is returned, which VB compares equal to an empty
    ''' string, so cmbInject_Click continues.
    ''' </summary>
    Public Function InjectMeta(ByVal Filename) As String
        Dim MetaFile As BinaryReader
        Dim MapFile As BinaryReader
        Dim fs As New FileStream(Filename, FileMode.Open)
        MetaFile = New BinaryReader(fs)
        Dim fs2 As New FileStream(HaloMap.MapFile, FileMode.Open)
        MapFile = New BinaryReader(fs2)
        Dim counta As Integer
        ' An equal-sized file replaces the meta exactly; a shorter one overwrites its start, and
        ' the rest is zero-filled below.
        If MetaFile.BaseStream.Length <= Me.TagInfo.MetaSize Then
            MapFile.BaseStream.Seek(Me.TagInfo.MetaOffset, SeekOrigin.Begin)
            For counta = 1 To CInt(MetaFile.BaseStream.Length)
                MapFile.BaseStream.WriteByte(MetaFile.ReadByte())
            Next counta
        Else
            MsgBox("Meta being injected is larger than the current meta. Cannot inject.", MsgBoxStyle.OKOnly Or MsgBoxStyle.Critical, "Error")
            MetaFile.Close()
            MapFile.Close()
            Return "Cannot inject."
        End If
        ' A shorter meta has the rest of the old meta's space zero-filled.
        If (MetaFile.BaseStream.Length < Me.TagInfo.MetaSize) Then
            MapFile.BaseStream.Seek(Me.TagInfo.MetaOffset + MetaFile.BaseStream.Length, SeekOrigin.Begin)
            For counta = 1 To CInt(Me.TagInfo.MetaSize - MetaFile.BaseStream.Length)
                MapFile.BaseStream.WriteByte(0)
            Next counta
        End If
        MetaFile.Close()
        fs.Close()
        MetaFile = Nothing
        fs = Nothing
        MapFile.Close()
        fs2.Close()
        MapFile = Nothing
        fs2 = Nothing
    End Function

    ''' <summary>
    ''' Dumps MetaSize bytes from MetaOffset into Filename, replacing any existing file. The
    ''' BinaryReader wrapper is used only for its BaseStream.
    ''' </summary>
    Public Function GetMeta(ByVal Filename) As String
        Dim MetaFile As BinaryReader
        Dim MapFile As BinaryReader
        Dim fs As New FileStream(Filename, FileMode.Create)
        MetaFile = New BinaryReader(fs)
        Dim fs2 As New FileStream(HaloMap.MapFile, FileMode.Open)
        MapFile = New BinaryReader(fs2)
        MapFile.BaseStream.Seek(Me.TagInfo.MetaOffset, SeekOrigin.Begin)
        Dim counta As Integer
        For counta = 1 To CInt(Me.TagInfo.MetaSize)
            MetaFile.BaseStream.WriteByte(MapFile.ReadByte())
        Next counta
        MetaFile.Close()
        fs.Close()
        MetaFile = Nothing
        fs = Nothing
        MapFile.Close()
        fs2.Close()
        MapFile = Nothing
        fs2 = Nothing
    End Function

    ''' <summary>
    ''' Fills lstDependencies with readable text and lstDependInfo with matching records of absolute
    ''' offset, class and hex ident. Both lists use the same index for the same dependency, and
    ''' lstDependencies_Click and btnSwapDepend_Click rely on that.
    ''' </summary>
    Public Function ScanMeta(ByVal Filename)
        Dim reader As BinaryReader
        Dim fs As New FileStream(Filename, FileMode.Open)
        reader = New BinaryReader(fs)
        lstDependencies.Items.Clear()
        lstDependInfo.Items.Clear()
        cmbDependToSwap.Items.Clear()
        cmbDependIdents.Items.Clear()
        Dim counta As Integer
        Dim temp As String
        Dim Ident As String
        Dim DependencyNumber As Integer
        For counta = 0 To ((TagInfo.MetaSize - 4) / 4)
            reader.BaseStream.Seek(counta * 4, SeekOrigin.Begin)
            temp = Chr(reader.ReadByte()) & Chr(reader.ReadByte()) & Chr(reader.ReadByte()) & Chr(reader.ReadByte())
            If IsTag(ReverseString(temp)) = True Then
                ' After the class at word counta is read, the stream sits at counta * 4 + 4.
                ' Skipping 8 more bytes reaches the ident at counta * 4 + 12.
                reader.BaseStream.Seek(reader.BaseStream.Position + 8, SeekOrigin.Begin)
                ' Ident is declared as a String, so the Integer is turned into text and back again
                ' when it is passed to LocateByID and compared with GetIdent.
                Ident = reader.ReadInt32()
                DependencyNumber = LocateByID(Ident)
                If DependencyNumber > 0 Then
                    ' The ident must also equal the entry's ident read fresh from the file, not
                    ' just the cached Idents array.
                    If GetIdent(DependencyNumber) = Ident Then
                        lstDependencies.Items.Add(ReverseString(temp) & " - " & GetFilename(DependencyNumber))
                        ' Position - 4 + MetaOffset turns the ident's offset within the meta into
                        ' the absolute map offset that btnSwapDepend_Click writes to.
                        lstDependInfo.Items.Add(reader.BaseStream.Position - 4 + TagInfo.MetaOffset & "|" & ReverseString(temp) & "|" & Hex(Ident))
                    End If
                Else
                    ' Ident holds the ident as a string. Hex of Integer -1 and Hex of 4294967295
                    ' are both "FFFFFFFF", so this matches the -1 ident.
                    If Hex(Ident) = Hex(4294967295) Then
                        lstDependencies.Items.Add(ReverseString(temp) & " - Nulled Out")
                        lstDependInfo.Items.Add(reader.BaseStream.Position - 4 + TagInfo.MetaOffset & "|" & ReverseString(temp) & "|" & Hex(Ident))
                    Else
                        lstDependencies.Items.Add(ReverseString(temp) & " - Unknown Dependency")
                        lstDependInfo.Items.Add(reader.BaseStream.Position - 4 + TagInfo.MetaOffset & "|" & ReverseString(temp) & "|" & Hex(Ident))
                    End If
                End If
            End If
        Next counta
        reader.Close()
        fs.Close()
        reader = Nothing
        fs = Nothing
    End Function
#End Region

    ''' <summary>
    ''' Rebuilds every list from the current HaloMap values without reading the header again,
    ''' resetting the form as mnuOpen_Click does. cmbSaveTag_Click calls it after changing classes
    ''' or names.
    ''' </summary>
    Public Function ReloadList()
        'Clearing Ofs
        lblMetaOffset.Text = "Meta Offset - "
        lblOffset.Text = "Offset - "
        lblValue.Text = "Value - "
        lblIdent.Text = "Identifier - "
        lblMetaSize.Text = "Meta Size - "
        txtFilename.Text = ""
        TagInfo = Nothing
        comT1.Items.Clear()
        comT2.Items.Clear()
        comT3.Items.Clear()

        'Clearing other stuff
        lblIndexOffset.Text = "Index Offset - "
        lblNOTS.Text = "Number of Tags - "
        lblMagic.Text = "Magic - "
        lstDependencies.Items.Clear()
        lstDependInfo.Items.Clear()
        cmbDependToSwap.Items.Clear()
        cmbDependIdents.Items.Clear()

        'Remove old list
        trwTags.Nodes.Clear()
        lstTagTypes.Items.Clear()
        ' Sorting is off while nodes are added, so each new node lands at the end and GetNodeCount
        ' - 1 addresses it. It is switched back on once all nodes exist.
        trwTags.Sorted = False

        Dim reader As BinaryReader
        Dim fs As New FileStream(HaloMap.MapFile, FileMode.Open)
        reader = New BinaryReader(fs)
        ' The arrays get NOTS + 1 slots so that tag numbers 1 to NOTS index them directly.
        ReDim Idents(HaloMap.NOTS)
        ReDim Tags(HaloMap.NOTS)
        Dim counta As Integer
        Dim temp As String
        Dim exists As Boolean
        Dim NameOffset As Double
        Dim NameByte As Byte
        Dim s As String
        Dim counto As Integer
        ' First pass: one root node per distinct class, found by a linear search of the existing
        ' node Tags. Each new class also goes into lstTagTypes and the three class combos.
        For counta = 1 To HaloMap.NOTS
            reader.BaseStream.Seek(HaloMap.IndexOffset + ((counta - 1) * &H20), SeekOrigin.Begin)
            temp = New String(reader.ReadChars(4))
            temp = ReverseString(temp)
            exists = False
            For counto = 0 To (trwTags.GetNodeCount(False) - 1)
                If trwTags.Nodes(counto).Tag = temp Then
                    exists = True
                    Exit For
                End If
            Next counto
            If exists = False Then
                trwTags.Nodes.Add("[" & temp & "] " & DefineTagType(temp))
                trwTags.Nodes((trwTags.GetNodeCount(False) - 1)).Tag = temp
                lstTagTypes.Items.Add(temp)
                comT1.Items.Add(temp)
                comT2.Items.Add(temp)
                comT3.Items.Add(temp)
            End If
        Next counta
        ' Second pass: each entry's name goes under its class node, and the tag number is stored
        ' in the child's Tag so AfterSelect can recover it. Idents and Tags are filled here.
        For counta = 1 To HaloMap.NOTS
            reader.BaseStream.Seek(HaloMap.IndexOffset + ((counta - 1) * &H20), SeekOrigin.Begin)
            temp = New String(reader.ReadChars(4))
            temp = ReverseString(temp)
            For counto = 0 To (trwTags.GetNodeCount(False) - 1)
                If trwTags.Nodes(counto).Tag = temp Then
                    reader.BaseStream.Seek(HaloMap.IndexOffset + ((counta - 1) * &H20) + &H10, SeekOrigin.Begin)
                    NameOffset = reader.ReadInt32()
                    NameOffset = NameOffset - HaloMap.Magic
                    reader.BaseStream.Seek(NameOffset, SeekOrigin.Begin)
                    NameByte = 1
                    s = ""
                    While NameByte <> 0
                        NameByte = reader.ReadByte()
                        If NameByte <> 0 Then
                            s = s & Chr(NameByte)
                        End If
                    End While
                    trwTags.Nodes(counto).Nodes.Add(s)
                    reader.BaseStream.Seek(HaloMap.IndexOffset + ((counta - 1) * &H20) + &HC, SeekOrigin.Begin)
                    Idents(counta) = reader.ReadInt32()
                    trwTags.Nodes(counto).Nodes((trwTags.Nodes(counto).GetNodeCount(False) - 1)).Tag = counta
                    Tags(counta).Filename = s
                    Tags(counta).Tag = temp
                    s = ""
                    Exit For
                End If
            Next counto
        Next counta
        trwTags.Sorted = True
        reader.Close()
        fs.Close()
        reader = Nothing
        fs = Nothing
        ' An extra entry of four Chr(255) characters goes after all the classes in each class
        ' combo.
        temp = Chr(255) & Chr(255) & Chr(255) & Chr(255)
        comT1.Items.Add(temp)
        comT2.Items.Add(temp)
        comT3.Items.Add(temp)
    End Function

#Region "Dependecy Dumping"

    ''' <summary>
    ''' Dumps a tag's meta and .data sidecar under Path, mirroring the tag's name as folders, then
    ''' recurses into each dependency found in the dumped meta. An existing .meta file stops the
    ''' descent, which also ends any cycle between tags.
    ''' </summary>
    Public Function SaveMetaRecursive(ByVal Path, ByVal TagNumber)
        Dim folder As String
        Dim strSplit() As String = Split(GetFilename(TagNumber), "\")
        Dim SubFolder As String
        Dim counta2 As Integer
        ' Every name segment except the last becomes a folder: "weapons\pistol\pistol" gives
        ' SubFolder "\weapons\pistol". Replace then collapses the doubled separator that follows
        ' Path.
        For counta As Integer = LBound(strSplit) To UBound(strSplit) - 1
            SubFolder = SubFolder & "\" & strSplit(counta)
        Next counta
        folder = Replace(Path & "\" & SubFolder, "\\", "\")
        ' A name whose resolved path leaves Path, such as one with .. segments, produces no folder
        ' and no file.
        If Not IsWithinFolder(Path, folder & "\") Then Exit Function
        If System.IO.Directory.Exists(folder) = False Then
            MkDir(folder)
        End If
        ' The file name is the last segment plus the class in brackets, for example
        ' pistol[weap].meta.
        Dim m As String = folder & "\" & strSplit(UBound(strSplit)) & "[" & GetTagType1(TagNumber) & "].meta"
        m = Replace(m, "\\", "\")
        If Not IsWithinFolder(Path, m) Then Exit Function
        If System.IO.File.Exists(m) = False Then
            Dim MetaOffset As Integer
            Dim MetaSize As Integer
            Dim fs As FileStream
            Dim reader As BinaryReader
            Dim temp As String
            Dim Ident As Integer
            Dim DependencyNumber As Integer
            MetaSize = GetMetaSize(TagNumber)
            MetaOffset = CInt(GetMetaOffset(TagNumber))
            SaveMeta(m, MetaSize, MetaOffset)
            SaveReflexiveFile(m, m & ".data", MetaSize, MetaOffset)
            fs = New FileStream(m, FileMode.Open)
            reader = New BinaryReader(fs)
            ' Scans the dumped copy with the same word walk as ScanMeta. LocateByID returns -1 for
            ' unknown idents, and those are skipped.
            For counta2 = 0 To ((GetMetaSize(TagNumber) - 4) / 4)
                reader.BaseStream.Seek(counta2 * 4, SeekOrigin.Begin)
                temp = Chr(reader.ReadByte()) & Chr(reader.ReadByte()) & Chr(reader.ReadByte()) & Chr(reader.ReadByte())
                If IsTag(ReverseString(temp)) = True Then
                    reader.BaseStream.Seek(reader.BaseStream.Position + 8, SeekOrigin.Begin)
                    Ident = reader.ReadInt32()
                    DependencyNumber = CInt(Me.LocateByID(Ident))
                    If DependencyNumber > 0 Then
                        SaveMetaRecursive(Path, DependencyNumber)
                    End If
                End If
            Next counta2
            reader.Close()
            fs.Close()
            reader = Nothing
            fs = Nothing
        End If
    End Function

    ''' <summary>
    ''' Resolves both paths and requires the target to start with the base plus a trailing
    ''' separator, ignoring case. Example: base C:\out and target C:\out\..\x resolve to C:\x, which
    ''' fails. The added separator also stops C:\outer from matching C:\out.
    ''' </summary>
    Private Function IsWithinFolder(ByVal baseFolder As String, ByVal target As String) As Boolean
        Dim root As String = System.IO.Path.GetFullPath(baseFolder)
        If Not root.EndsWith(System.IO.Path.DirectorySeparatorChar.ToString()) Then
            root = root & System.IO.Path.DirectorySeparatorChar
        End If
        Dim full As String = System.IO.Path.GetFullPath(target)
        Return full.StartsWith(root, StringComparison.OrdinalIgnoreCase)
    End Function

    ''' <summary>
    ''' Copies MetaSize bytes from MetaOffset into Filename, like GetMeta, but takes the size and
    ''' offset as arguments so the recursion doesn't change TagInfo.
    ''' </summary>
    Public Function SaveMeta(ByVal Filename, ByVal MetaSize, ByVal MetaOffset) As String
        Dim MetaFile As BinaryReader
        Dim MapFile As BinaryReader
        Dim fs As New FileStream(Filename, FileMode.Create)
        MetaFile = New BinaryReader(fs)
        Dim fs2 As New FileStream(HaloMap.MapFile, FileMode.Open)
        MapFile = New BinaryReader(fs2)
        MapFile.BaseStream.Seek(MetaOffset, SeekOrigin.Begin)
        Dim counta As Integer
        For counta = 1 To MetaSize
            MetaFile.BaseStream.WriteByte(MapFile.ReadByte())
        Next counta
        MetaFile.Close()
        fs.Close()
        MetaFile = Nothing
        fs = Nothing
        MapFile.Close()
        fs2.Close()
        MapFile = Nothing
        fs2 = Nothing
    End Function

    ''' <summary>
    ''' Writes the same sidecar format as CheckMeta, driven by the arguments instead of TagInfo.
    ''' </summary>
    Public Function SaveReflexiveFile(ByVal Filename, ByVal Filename2, ByVal MetaSize, ByVal MetaOffset)
        Dim reader As BinaryReader
        Dim fs As New FileStream(Filename, FileMode.Open)
        reader = New BinaryReader(fs)

        Dim TempVal As Integer
        Dim DependencyNumber As Integer
        Dim SW As StreamWriter = System.IO.File.CreateText(Filename2)
        SW.NewLine = vbCrLf
        Dim counta As Integer
        For counta = 0 To ((MetaSize - 4) / 4)
            reader.BaseStream.Seek(counta * 4, SeekOrigin.Begin)
            TempVal = reader.ReadInt32()
            ' Example: MetaOffset 0x1000, MetaSize 0x200 and a word of Magic + 0x1080 give a
            ' Reflexive record with target 0x80. A word of exactly Magic + 0x1000 is excluded by
            ' the strict comparison.
            If ((TempVal - HaloMap.Magic > MetaOffset) And (TempVal - HaloMap.Magic < MetaOffset + MetaSize)) Then
                SW.WriteLine("Reflexive|" & reader.BaseStream.Position - 4 & "|" & (TempVal - MetaOffset - HaloMap.Magic))
            Else
                reader.BaseStream.Seek(counta * 4, SeekOrigin.Begin)
                Dim temp As String
                temp = Chr(reader.ReadByte()) & Chr(reader.ReadByte()) & Chr(reader.ReadByte()) & Chr(reader.ReadByte())
                If IsTag(ReverseString(temp)) = True Then
                    reader.BaseStream.Seek(counta * 4 + 12, SeekOrigin.Begin)
                    TempVal = reader.ReadInt32()
                    DependencyNumber = LocateByID(TempVal)
                    If DependencyNumber > 0 Then
                        SW.WriteLine("Dependency|" & reader.BaseStream.Position - 4 & "|" & GetFilename(DependencyNumber) & "|" & GetTagType1(DependencyNumber))
                    End If
                End If
            End If
        Next counta
        SW.Flush()
        SW.Close()
        reader.Close()
        fs.Close()
        reader = Nothing
        fs = Nothing
    End Function

    ''' <summary>
    ''' Linear search of the cached Idents. It returns the first 1-based tag number with that ident,
    ''' or -1, and its results are only as current as the last listing.
    ''' </summary>
    Public Function LocateByID(ByVal intID As Integer)
        Dim counta As Integer
        For counta = 1 To HaloMap.NOTS
            If Idents(counta) = intID Then
                Return counta
            End If
        Next counta
        Return -1
    End Function

    ''' <summary>
    ''' Returns True only for the class codes listed below. Each call pumps UI messages with
    ''' Scanning set, so long meta scans keep the window responsive while tree selection stays
    ''' blocked.
    ''' </summary>
    Public Function IsTag(ByVal Tag) As Boolean
        IsTag = False
        Scanning = True
        System.Windows.Forms.Application.DoEvents()
        Scanning = False
        If Tag = "bitm" Then
            IsTag = True
        End If
        If Tag = "snd!" Then
            IsTag = True
        End If
        If Tag = "lsnd" Then
            IsTag = True
        End If
        If Tag = "weap" Then
            IsTag = True
        End If
        If Tag = "vehi" Then
            IsTag = True
        End If
        If Tag = "mode" Then
            IsTag = True
        End If
        If Tag = "mod2" Then
            IsTag = True
        End If
        If Tag = "proj" Then
            IsTag = True
        End If
        If Tag = "lens" Then
            IsTag = True
        End If
        If Tag = "scnr" Then
            IsTag = True
        End If
        If Tag = "ssce" Then
            IsTag = True
        End If
        If Tag = "snde" Then
            IsTag = True
        End If
        If Tag = "obje" Then
            IsTag = True
        End If
        If Tag = "unit" Then
            IsTag = True
        End If
        If Tag = "bipd" Then
            IsTag = True
        End If
        If Tag = "item" Then
            IsTag = True
        End If
        If Tag = "eqip" Then
            IsTag = True
        End If
        If Tag = "garb" Then
            IsTag = True
        End If
        If Tag = "scen" Then
            IsTag = True
        End If
        If Tag = "devi" Then
            IsTag = True
        End If
        If Tag = "mach" Then
            IsTag = True
        End If
        If Tag = "ctrl" Then
            IsTag = True
        End If
        If Tag = "lifi" Then
            IsTag = True
        End If
        If Tag = "plac" Then
            IsTag = True
        End If
        If Tag = "shdr" Then
            IsTag = True
        End If
        If Tag = "ustr" Then
            IsTag = True
        End If
        If Tag = "sbsp" Then
            IsTag = True
        End If
        If Tag = "mply" Then
            IsTag = True
        End If
        If Tag = "itmc" Then
            IsTag = True
        End If
        If Tag = "hmt " Then
            IsTag = True
        End If
        If Tag = "trak" Then
            IsTag = True
        End If
        If Tag = "actr" Then
            IsTag = True
        End If
        If Tag = "actv" Then
            IsTag = True
        End If
        If Tag = "antr" Then
            IsTag = True
        End If
        If Tag = "sky " Then
            IsTag = True
        End If
        If Tag = "grhi" Then
            IsTag = True
        End If
        If Tag = "unhi" Then
            IsTag = True
        End If
        If Tag = "wphi" Then
            IsTag = True
        End If
        If Tag = "coll" Then
            IsTag = True
        End If
        If Tag = "cont" Then
            IsTag = True
        End If
        If Tag = "deca" Then
            IsTag = True
        End If
        If Tag = "effe" Then
            IsTag = True
        End If
        If Tag = "part" Then
            IsTag = True
        End If
        If Tag = "pctl" Then
            IsTag = True
        End If
        If Tag = "rain" Then
            IsTag = True
        End If
        If Tag = "matg" Then
            IsTag = True
        End If
        If Tag = "hud#" Then
            IsTag = True
        End If
        If Tag = "hudg" Then
            IsTag = True
        End If
        If Tag = "jpt!" Then
            IsTag = True
        End If
        If Tag = "ligh" Then
            IsTag = True
        End If
        If Tag = "glw!" Then
            IsTag = True
        End If
        If Tag = "mgs2" Then
            IsTag = True
        End If
        If Tag = "phys" Then
            IsTag = True
        End If
        If Tag = "pphy" Then
            IsTag = True
        End If
        If Tag = "fog " Then
            IsTag = True
        End If
        If Tag = "wind" Then
            IsTag = True
        End If
        If Tag = "senv" Then
            IsTag = True
        End If
        If Tag = "dobc" Then
            IsTag = True
        End If
        If Tag = "font" Then
            IsTag = True
        End If
        If Tag = "udlg" Then
            IsTag = True
        End If
        If Tag = "soso" Then
            IsTag = True
        End If
        If Tag = "sotr" Then
            IsTag = True
        End If
        If Tag = "swat" Then
            IsTag = True
        End If
        If Tag = "sgla" Then
            IsTag = True
        End If
        If Tag = "smet" Then
            IsTag = True
        End If
        If Tag = "spla" Then
            IsTag = True
        End If
        If Tag = "schi" Then
            IsTag = True
        End If
        If Tag = "scex" Then
            IsTag = True
        End If
        If Tag = "tagc" Then
            IsTag = True
        End If
        If Tag = "foot" Then
            IsTag = True
        End If
        If Tag = "ant!" Then
            IsTag = True
        End If
        If Tag = "str#" Then
            IsTag = True
        End If
        If Tag = "colo" Then
            IsTag = True
        End If
        If Tag = "flag" Then
            IsTag = True
        End If
        If Tag = "metr" Then
            IsTag = True
        End If
        If Tag = "devc" Then
            IsTag = True
        End If
        If Tag = "DeLa" Then
            IsTag = True
        End If
        If Tag = "Soul" Then
            IsTag = True
        End If
    End Function

    ''' <summary>
    ''' Returns the first tag number whose cached class and name both match exactly, with case
    ''' counting, or -1 when none does.
    ''' </summary>
    Public Function LocateByTagClassAndFilename(ByVal strDependencyTagClass As String, ByVal strDependencyFilename As String) As Integer
        Dim intCounter As Integer
        For intCounter = 1 To HaloMap.NOTS
            If Tags(intCounter).Tag = strDependencyTagClass And Tags(intCounter).Filename = strDependencyFilename Then
                Return intCounter
            End If
        Next intCounter
        Return -1
    End Function

#End Region

#Region "Menu Items for File"

    Private Sub itmAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles itmAbout.Click
        Dim frm As New frmABout()
        frm.Show()
    End Sub

    ''' <summary>
    ''' Opens a map, resets every panel, reads the header and builds the tag lists. A compressed map
    ''' is rejected after the reset, which leaves the form empty.
    ''' </summary>
    Private Sub mnuOpen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuOpen.Click
        Dim reader As BinaryReader
        ofdOpen.FileName = ""
        ofdOpen.Filter = "Halo Map File (*.map)|*.map"
        If ofdOpen.ShowDialog() = DialogResult.Cancel Then Exit Sub
        If ofdOpen.FileName = "" Then Exit Sub
        HaloMap.MapFile = ofdOpen.FileName
        Me.Text = "Halo Hacker Tools"
        'remove old list
        trwTags.Nodes.Clear()
        lstTagTypes.Items.Clear()

        'Clearing Ofs
        lblMetaOffset.Text = "Meta Offset - "
        lblOffset.Text = "Offset - "
        lblValue.Text = "Value - "
        lblIdent.Text = "Identifier - "
        lblMetaSize.Text = "Meta Size - "
        txtFilename.Text = ""
        TagInfo = Nothing
        comT1.Items.Clear()
        comT2.Items.Clear()
        comT3.Items.Clear()
        'Clearing other stuff
        lblIndexOffset.Text = "Index Offset - "
        lblNOTS.Text = "Number of Tags - "
        lblMagic.Text = "Magic - "
        lstDependencies.Items.Clear()
        lstDependInfo.Items.Clear()
        cmbDependToSwap.Items.Clear()
        cmbDependIdents.Items.Clear()

        Dim fs As New FileStream(HaloMap.MapFile, FileMode.Open)
        reader = New BinaryReader(fs)
        reader.BaseStream.Seek(0, SeekOrigin.Begin)
        HaloMap.MapLength = reader.BaseStream.Length
        trwTags.Sorted = False

        reader.BaseStream.Seek(&H8, SeekOrigin.Begin)
        HaloMap.UncompLength = reader.ReadInt32()

        ' The int at offset 8 is treated as the full map length; a file shorter than that counts
        ' as compressed.
        If HaloMap.MapLength < HaloMap.UncompLength Then
            HaloMap.Compression = True
        Else
            HaloMap.Compression = False
        End If

        If HaloMap.Compression = False Then
            reader.BaseStream.Seek(&H4, SeekOrigin.Begin)
            HaloMap.MapVersion = reader.ReadByte()

            GetMapSystem()

            reader.BaseStream.Seek(&H60, SeekOrigin.Begin)
            HaloMap.MapTypeNum = reader.ReadByte()

            GetMapType()

            reader.BaseStream.Seek(32, SeekOrigin.Begin)
            ' Reads the 32-character name field and passes it to DefineMapName to build the window
            ' title.
            HaloMap.MapName = New String(reader.ReadChars(32))
            Me.Text = "Halo Hacker Tools - " & HaloMap.MapSystem & " " & HaloMap.MapType & " : " & DefineMapName(HaloMap.MapName)

            reader.BaseStream.Seek(16, SeekOrigin.Begin)
            HaloMap.IndexHeader = reader.ReadInt32()

            ' The tag count sits 12 bytes into the index header, whose file offset is stored at
            ' offset 16.
            reader.BaseStream.Seek(HaloMap.IndexHeader + 12, SeekOrigin.Begin)
            HaloMap.NOTS = reader.ReadInt32()

            ' HeaderLength is only the first byte at IndexHeader, while IndexPointer is the full
            ' int stored there.
            reader.BaseStream.Seek(HaloMap.IndexHeader, SeekOrigin.Begin)
            HaloMap.HeaderLength = reader.ReadByte()
            reader.BaseStream.Seek(HaloMap.IndexHeader, SeekOrigin.Begin)
            HaloMap.IndexPointer = reader.ReadInt32()
            ' Magic converts stored pointers into file offsets, and IndexOffset works out to
            ' HeaderLength + IndexHeader. Example: IndexHeader 0x100, HeaderLength 0x28 and
            ' IndexPointer 0x40440028 give Magic 0x4043FF00 and IndexOffset 0x128.
            HaloMap.Magic = HaloMap.IndexPointer - HaloMap.HeaderLength - HaloMap.IndexHeader
            HaloMap.IndexOffset = HaloMap.IndexPointer - HaloMap.Magic
            lblNOTS.Text = "Number of Tags - " & HaloMap.NOTS
            lblIndexOffset.Text = "Index Offset - 0x" & Hex(HaloMap.IndexOffset)
            ' Adds 2^32 so that a negative Magic shows as its unsigned 32-bit hex.
            If HaloMap.Magic < 0 Then
                lblMagic.Text = "Magic - " & Hex(HaloMap.Magic + 4294967296)
            Else
                lblMagic.Text = "Magic - " & Hex(HaloMap.Magic)
            End If

            ReDim Idents(HaloMap.NOTS)
            ReDim Tags(HaloMap.NOTS)
            Dim counta As Integer
            Dim temp As String
            Dim exists As Boolean
            Dim NameOffset As Double
            Dim NameByte As Byte
            Dim s As String
            Dim counto As Integer

            ' These two passes match the ones in ReloadList and build the same tree, combos and
            ' cached arrays.
            For counta = 1 To HaloMap.NOTS
                reader.BaseStream.Seek((HaloMap.IndexOffset + (((counta - 1) * &H20))), SeekOrigin.Begin)
                temp = New String(reader.ReadChars(4))
                temp = ReverseString(temp)
                exists = False
                For counto = 0 To (trwTags.GetNodeCount(False) - 1)
                    If trwTags.Nodes(counto).Tag = temp Then
                        exists = True
                        Exit For
                    End If
                Next counto
                If exists = False Then
                    trwTags.Nodes.Add("[" & temp & "] " & DefineTagType(temp))
                    trwTags.Nodes((trwTags.GetNodeCount(False) - 1)).Tag = temp
                    lstTagTypes.Items.Add(temp)
                    comT1.Items.Add(temp)
                    comT2.Items.Add(temp)
                    comT3.Items.Add(temp)
                End If
            Next counta

            For counta = 1 To HaloMap.NOTS
                reader.BaseStream.Seek((HaloMap.IndexOffset + (((counta - 1) * &H20))), SeekOrigin.Begin)
                temp = New String(reader.ReadChars(4))
                temp = ReverseString(temp)

                For counto = 0 To (trwTags.GetNodeCount(False) - 1)
                    If trwTags.Nodes(counto).Tag = temp Then
                        reader.BaseStream.Seek((HaloMap.IndexOffset + ((counta - 1) * &H20)) + &H10, SeekOrigin.Begin)
                        NameOffset = reader.ReadInt32()
                        NameOffset = NameOffset - HaloMap.Magic
                        reader.BaseStream.Seek(NameOffset, SeekOrigin.Begin)
                        NameByte = 1
                        While NameByte <> 0
                            NameByte = reader.ReadByte()
                            If NameByte <> 0 Then
                                s = s & Chr(NameByte)
                            End If
                        End While
                        trwTags.Nodes(counto).Nodes.Add(s)
                        reader.BaseStream.Seek(HaloMap.IndexOffset + ((counta - 1) * &H20) + &HC, SeekOrigin.Begin)
                        ' Idents is filled during this pass, so LocateByID gives results only
                        ' after a map has been listed.
                        Idents(counta) = reader.ReadInt32()

                        trwTags.Nodes(counto).Nodes((trwTags.Nodes(counto).GetNodeCount(False) - 1)).Tag = counta
                        Tags(counta).Filename = s
                        Tags(counta).Tag = temp

                        s = ""
                        Exit For
                    End If
                Next counto
            Next counta

            trwTags.Sorted = True
            reader.Close()
            fs.Close()
            reader = Nothing
            fs = Nothing
            temp = Chr(255) & Chr(255) & Chr(255) & Chr(255)
            comT1.Items.Add(temp)
            comT2.Items.Add(temp)
            comT3.Items.Add(temp)
        Else
            MsgBox("Error: Map is Compressed!")
            fs.Close()
        End If
    End Sub

    Private Sub mnuClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuClose.Click
        Me.Text = "Halo Hacker Tools"
        trwTags.Nodes.Clear()
        lstTagTypes.Items.Clear()

        'Clearing Ofs
        lblMetaOffset.Text = "Meta Offset - "
        lblOffset.Text = "Offset - "
        lblValue.Text = "Value - "
        lblIdent.Text = "Identifier - "
        lblMetaSize.Text = "Meta Size - "
        txtFilename.Text = ""
        TagInfo = Nothing
        comT1.Items.Clear()
        comT2.Items.Clear()
        comT3.Items.Clear()
        'Clearing other stuff
        lblIndexOffset.Text = "Index Offset - "
        lblNOTS.Text = "Number of Tags - "
        lblMagic.Text = "Magic - "
        lstDependencies.Items.Clear()
        lstDependInfo.Items.Clear()
        cmbDependToSwap.Items.Clear()
        cmbDependIdents.Items.Clear()
    End Sub

#Region "Tag Viewer"

    ''' <summary>
    ''' Cancels selection changes while IsTag is pumping messages.
    ''' </summary>
    Private Sub trwTags_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles trwTags.BeforeSelect
        e.Cancel = Scanning
    End Sub

    Private Sub trwTags_AfterSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trwTags.AfterSelect
        ' Only tag nodes carry a numeric Tag; class nodes hold their class code and are ignored
        ' here.
        If IsNumeric(e.Node.Tag) = True Then
            ' sbsp tags get MetaSize 0, so no meta is dumped or scanned and the dependency lists
            ' are only cleared.
            If e.Node.Parent.Tag = "sbsp" Then
                TagInfo.TagNumber = CInt(Val(e.Node.Tag))
                TagInfo.MetaOffset = CDbl(GetMetaOffset(Val(e.Node.Tag)))
                TagInfo.Filename = CStr(GetFilename(Val(e.Node.Tag)))
                TagInfo.TagType1 = GetTagType1(Val(e.Node.Tag))
                TagInfo.TagType2 = GetTagType2(Val(e.Node.Tag))
                TagInfo.TagType3 = GetTagType3(Val(e.Node.Tag))
                TagInfo.MetaSize = 0
                ' MaxLength fixes edits to the current name length, which SetFilename later uses
                ' as the number of bytes to write.
                txtFilename.MaxLength = Len(TagInfo.Filename)
                lblMetaOffset.Text = "Meta Offset - 0x" & Hex(TagInfo.MetaOffset)
                lblOffset.Text = "Offset - 0x" & Hex(GetSwapOffset(Val(e.Node.Tag)))
                lblValue.Text = "Value - " & SwapEndian(SpaceInt(Hex(GetSwapValue(Val(e.Node.Tag)))), True)
                lblIdent.Text = "Identifier - " & Hex(GetIdent(Val(e.Node.Tag)))
                lblMetaSize.Text = "Meta Size - " & TagInfo.MetaSize & " bytes"
                txtFilename.Text = TagInfo.Filename
                Me.FindTag1(TagInfo.TagType1)
                Me.FindTag2(TagInfo.TagType2)
                Me.FindTag3(TagInfo.TagType3)
                lstDependencies.Items.Clear()
                lstDependInfo.Items.Clear()
                cmbDependToSwap.Items.Clear()
                cmbDependIdents.Items.Clear()
            Else
                TagInfo.TagNumber = CInt(Val(e.Node.Tag))
                TagInfo.MetaOffset = CDbl(GetMetaOffset(Val(e.Node.Tag)))
                TagInfo.Filename = CStr(GetFilename(Val(e.Node.Tag)))
                TagInfo.TagType1 = GetTagType1(Val(e.Node.Tag))
                TagInfo.TagType2 = GetTagType2(Val(e.Node.Tag))
                TagInfo.TagType3 = GetTagType3(Val(e.Node.Tag))
                TagInfo.MetaSize = GetMetaSize(Val(e.Node.Tag))
                lblMetaOffset.Text = "Meta Offset - 0x" & Hex(TagInfo.MetaOffset)
                lblOffset.Text = "Offset - 0x" & Hex(GetSwapOffset(Val(e.Node.Tag)))
                lblValue.Text = "Value - " & SwapEndian(SpaceInt(Hex(GetSwapValue(Val(e.Node.Tag)))), True)
                lblIdent.Text = "Identifier - " & Hex(GetIdent(Val(e.Node.Tag)))
                lblMetaSize.Text = "Meta Size - " & TagInfo.MetaSize & " bytes"
                txtFilename.MaxLength = Len(TagInfo.Filename)
                txtFilename.Text = TagInfo.Filename
                Me.FindTag1(TagInfo.TagType1)
                Me.FindTag2(TagInfo.TagType2)
                Me.FindTag3(TagInfo.TagType3)
                ' Dependency Swapper mode dumps the meta to temp.meta beside the executable and
                ' scans it. Tag Editor mode builds an XMLLib editor for the tag and drops it if
                ' TagHandled is False.
                If Not EditingMode Then
                    GetMeta(Application.StartupPath & "\temp.meta")
                    ScanMeta(Application.StartupPath & "\temp.meta")
                    Application.DoEvents()
                Else
                    ' XMLLib.XMLGUI receives the whole HaloMap plus the tag's class, number and
                    ' meta offset.
                    GUI = New XMLLib.XMLGUI(HaloMap, TagInfo.TagType1, TagInfo.TagNumber, TagInfo.MetaOffset)
                    GUI.visible = True
                    lasttag = TagInfo.TagType1
                    If Not GUI.TagHandled Then
                        lasttag = ""
                        GUI.Unload()
                        GUI = Nothing
                    End If
                End If

            End If
        End If
        ' Hosts GUI in panel p whenever it is set; otherwise p is hidden.
        If Not GUI Is Nothing Then
            p.Controls.Clear()
            GUI.Location = New Point(0, 0)
            GUI.Dock = DockStyle.None
            p.Controls.Add(GUI)
            GUI.Visible = True
            p.Visible = True
        Else
            p.Visible = False
        End If
    End Sub

#End Region

#End Region

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Me.Close()
    End Sub

#Region "Meta Swapper"

    ''' <summary>
    ''' Lists every tag of the selected dependency's class, plus a Nulled Out entry with ident -1,
    ''' and preselects the one whose hex ident matches the stored record. Any runtime error ends the
    ''' handler silently.
    ''' </summary>
    Private Sub lstDependencies_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstDependencies.Click
        On Error GoTo failure
        If lstDependencies.Items.Count = 0 Then Exit Sub
        cmbDependToSwap.Items.Clear()
        cmbDependIdents.Items.Clear()
        lstDependInfo.SelectedIndex = lstDependencies.SelectedIndex
        Dim counta As Integer
        Dim counta2 As Integer
        Dim counta3 As Integer
        For counta = 0 To (trwTags.GetNodeCount(False) - 1)
            ' The class node is found by rebuilding its display text, "[class] " plus
            ' DefineTagType, the same way the listing code creates it.
            If trwTags.Nodes(counta).Text = "[" & Split(lstDependInfo.Items(lstDependInfo.SelectedIndex), "|")(1) & "] " & DefineTagType(Split(lstDependInfo.Items(lstDependInfo.SelectedIndex), "|")(1)) Then
                For counta2 = 0 To (trwTags.Nodes(counta).GetNodeCount(False) - 1)
                    cmbDependToSwap.Items.Add(trwTags.Nodes(counta).Nodes(counta2).Text)
                    cmbDependIdents.Items.Add(GetIdent(Val(trwTags.Nodes(counta).Nodes(counta2).Tag)))
                Next counta2
                Exit For
            End If
        Next counta
        cmbDependToSwap.Items.Add("Nulled Out")
        cmbDependIdents.Items.Add("-1")
        For counta3 = 0 To (cmbDependIdents.Items.Count - 1)
            cmbDependIdents.SelectedIndex = counta3
            ' Hex of the combo text is compared with the record's hex ident. "-1" gives FFFFFFFF,
            ' the same text ScanMeta stores for nulled entries.
            If Hex(cmbDependIdents.Text) = Split(lstDependInfo.Items(lstDependInfo.SelectedIndex), "|")(2) Then
                cmbDependToSwap.SelectedIndex = counta3
                cmbDependIdents.SelectedIndex = counta3
                Exit For
            End If
        Next counta3
        Exit Sub
failure:
    End Sub

    ''' <summary>
    ''' Writes the chosen ident as a 32-bit integer at the absolute offset in field 0 of the
    ''' selected lstDependInfo record, then updates both list entries to match. On error, only the
    ''' stream is closed.
    ''' </summary>
    Private Sub btnSwapDepend_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSwapDepend.Click
        On Error GoTo failure
        Dim fs As New FileStream(HaloMap.MapFile, FileMode.Open)
        Dim writer As BinaryWriter
        writer = New BinaryWriter(fs)
        Dim Ident As Integer
        Ident = CInt(Val(cmbDependIdents.Text))
        writer.BaseStream.Seek(Val(Split(lstDependInfo.Items(lstDependInfo.SelectedIndex), "|")(0)), SeekOrigin.Begin)
        writer.Write(Ident)
        ' The record's hex ident is updated so that a later click preselects the new ident.
        lstDependInfo.Items(lstDependInfo.SelectedIndex) = Split(lstDependInfo.Items(lstDependInfo.SelectedIndex), "|")(0) & "|" & Split(lstDependInfo.Items(lstDependInfo.SelectedIndex), "|")(1) & "|" & Hex(cmbDependIdents.Text)
        lstDependencies.Items(lstDependencies.SelectedIndex) = Split(lstDependencies.Items(lstDependencies.SelectedIndex), " - ")(0) & " - " & cmbDependToSwap.Text
        MsgBox("Swapping dependencies done!")
        writer.Close()
        fs.Close()
        writer = Nothing
        fs = Nothing

        Exit Sub
failure:
        If Not fs Is Nothing Then fs.Close()

    End Sub

    ''' <summary>
    ''' Keeps the parallel name and ident combos on the same index.
    ''' </summary>
    Private Sub Combo_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles cmbDependToSwap.SelectedIndexChanged
        cmbDependIdents.SelectedIndex = cmbDependToSwap.SelectedIndex
    End Sub

#End Region

    ''' <summary>
    ''' Single mode dumps the selected meta and its .data sidecar to a chosen file. Recursive mode
    ''' dumps it and every dependency reachable from it into a chosen folder.
    ''' </summary>
    Private Sub cmbSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSave.Click
        If TagInfo.TagNumber = 0 Then Exit Sub
        If Not chkRecursive.Checked Then

            ' The suggested name uses the last path segment of the node text plus the class, for
            ' example pistol[weap].meta.
            Dim strSplit() As String = Split(trwTags.SelectedNode.Text, "\")

            sfdSave.FileName = strSplit(UBound(strSplit)) & "[" & TagInfo.TagType1 & "].meta"

            If sfdSave.ShowDialog() = DialogResult.Cancel Then Exit Sub
            If sfdSave.FileName = "" Then Exit Sub

            GetMeta(sfdSave.FileName)
            CheckMeta(sfdSave.FileName, sfdSave.FileName & ".data")

            MsgBox("Meta Saved Successfully.")
        Else

            If FBD.ShowDialog() = DialogResult.Cancel Then Exit Sub

            SaveMetaRecursive(FBD.SelectedPath, TagInfo.TagNumber)

            MsgBox("Recursive Meta Saving Complete.")

        End If
    End Sub

    ''' <summary>
    ''' Injects a .meta and rebases it with the .data sidecar stored next to it. It then dumps the
    ''' result to test.txt and rescans it to refresh the dependency list.
    ''' </summary>
    Private Sub cmbInject_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbInject.Click
        If TagInfo.TagNumber = 0 Then Exit Sub
        ofdOpen.FileName = ""
        ofdOpen.Filter = "Metadata File (*.meta)|*.meta"

        If ofdOpen.ShowDialog() = DialogResult.Cancel Then Exit Sub
        If ofdOpen.FileName = "" Then Exit Sub

        ' Any returned text means InjectMeta refused the file, so the sidecar is not applied.
        If InjectMeta(ofdOpen.FileName) <> "" Then Exit Sub
        FixReflexives(ofdOpen.FileName & ".data")
        GetMeta(Application.StartupPath & "\test.txt")
        ScanMeta(Application.StartupPath & "\test.txt")

        MsgBox("Injecting Meta Done.")
    End Sub

    ''' <summary>
    ''' Writes the three class codes and the padded name back into the index entry, then rebuilds
    ''' the lists from the file.
    ''' </summary>
    Private Sub cmbSaveTag_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbSaveTag.Click
        If TagInfo.TagNumber = 0 Then Exit Sub
        SetTagType1(TagInfo.TagNumber, comT1.Text)
        SetTagType2(TagInfo.TagNumber, comT2.Text)
        SetTagType3(TagInfo.TagNumber, comT3.Text)
        ' Passes the current text length and the MaxLength set from the original name; SetFilename
        ' pads to the latter.
        SetFilename(TagInfo.TagNumber, txtFilename.Text, Len(txtFilename.Text), txtFilename.MaxLength)

        ReloadList()
    End Sub

    ''' <summary>
    ''' Toggles between the two panels by swapping their heights and flips EditingMode. It then
    ''' reloads the selected tag in the new mode, as trwTags_AfterSelect does.
    ''' </summary>
    Private Sub lblMetaEditorTitle_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblMetaEditorTitle.Click
        If lblMetaEditorTitle.Text = "Dependency Swapper" Then
            p.Height = p2.Height
            p2.Height = 0
            lblMetaEditorTitle.Text = "Tag Editor"
            EditingMode = True
        Else
            p2.Height = p.Height
            p.Height = 0
            lblMetaEditorTitle.Text = "Dependency Swapper"
            EditingMode = False
        End If
        If TagInfo.TagNumber = 0 Then Exit Sub
        If Not EditingMode Then
            GetMeta(Application.StartupPath & "\temp.meta")
            ScanMeta(Application.StartupPath & "\temp.meta")
            Application.DoEvents()
        Else
            GUI = New XMLLib.XMLGUI(HaloMap, TagInfo.TagType1, TagInfo.TagNumber, TagInfo.MetaOffset)
            GUI.visible = True
            lasttag = TagInfo.TagType1
            If Not GUI.TagHandled Then
                lasttag = ""
                GUI.Unload()
                GUI = Nothing
            End If
        End If
        If Not GUI Is Nothing Then
            p.Controls.Clear()
            GUI.Location = New Point(0, 0)
            GUI.Dock = DockStyle.None
            p.Controls.Add(GUI)
            GUI.Visible = True
            p.Visible = True
        Else
            p.Visible = False
        End If
    End Sub
End Class
