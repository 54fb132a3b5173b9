<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Writes small maps of the layout in shared/NOTES.md, and answers the dialogs that frmMain opens.
''' </summary>
Module TestMaps
    Public Const Magic As Integer = &H40440000
    Public Messages As New List(Of String)

    ''' <summary>The ident that MakeMap gives tag number n.</summary>
    Function Ident(ByVal n As Integer) As Integer
        Return &HE0000000 + n
    End Function

    ''' <summary>Meta bytes: an Integer is a word, a String a class code stored reversed.</summary>
    Function Meta(ByVal ParamArray parts() As Object) As Byte()
        Dim ms As New MemoryStream()
        For Each part As Object In parts
            Dim b() As Byte
            If TypeOf part Is String Then
                b = Encoding.ASCII.GetBytes(StrReverse(part))
            Else
                b = BitConverter.GetBytes(CInt(part))
            End If
            ms.Write(b, 0, b.Length)
        Next part
        Return ms.ToArray()
    End Function

    ''' <summary>
    ''' tags holds class, name and meta of each tag in turn. The metas lie one after another from
    ''' 0x1000, in index order; the last ends the file.
    ''' </summary>
    Sub MakeMap(ByVal path As String, ByVal compressed As Boolean, ByVal ParamArray tags() As Object)
        Dim count As Integer = tags.Length \ 3
        Dim ms As New MemoryStream()
        Dim w As New BinaryWriter(ms)
        w.Write(New Byte(&H1000 - 1) {})
        Dim names As Integer = &H128 + count * &H20
        Dim metas As Integer = &H1000
        For n As Integer = 1 To count
            w.Seek(&H128 + (n - 1) * &H20, SeekOrigin.Begin)
            w.Write(Meta(tags(n * 3 - 3), -1, -1, Ident(n), Magic + names, Magic + metas))
            w.Seek(names, SeekOrigin.Begin)
            w.Write(Encoding.ASCII.GetBytes(tags(n * 3 - 2)))
            names = names + Len(tags(n * 3 - 2)) + 1
            w.Seek(metas, SeekOrigin.Begin)
            w.Write(CType(tags(n * 3 - 1), Byte()))
            metas = metas + tags(n * 3 - 1).Length
        Next n
        w.Seek(4, SeekOrigin.Begin) : w.Write(CByte(7))
        w.Seek(8, SeekOrigin.Begin) : w.Write(metas + If(compressed, 1, 0))
        w.Seek(&H10, SeekOrigin.Begin) : w.Write(&H100)
        w.Seek(&H20, SeekOrigin.Begin) : w.Write(Encoding.ASCII.GetBytes("bloodgulch"))
        w.Seek(&H60, SeekOrigin.Begin) : w.Write(CByte(1))
        w.Seek(&H100, SeekOrigin.Begin) : w.Write(Magic + &H128)
        w.Seek(&H10C, SeekOrigin.Begin) : w.Write(count)
        File.WriteAllBytes(path, ms.ToArray())
    End Sub

    ''' <summary>
    ''' The weap meta, 80 bytes at 0x1000: references to the bitm and the snd!, a reflexive to its
    ''' own +0x40, the float -1.0 before it, a nulled-out and an unknown bitm reference.
    ''' </summary>
    Function WeapMeta() As Byte()
        Return Meta("bitm", 0, 0, Ident(2), &HBF800000, Magic + &H1040, 0, 0, "snd!", 0, 0, Ident(3), "bitm", 0, 0, -1, "bitm", 0, 0, &H12345678)
    End Function

    ''' <summary>
    ''' Six tags: the weap; a bitm that refers back to it; a snd! that refers to tag 7, if more
    ''' adds one; a second bitm of 128 bytes of 0x77; an sbsp; an itmc (count 3, spawn time 30).
    ''' </summary>
    Function StandardMap(ByVal ParamArray more() As Object) As String
        Dim path As String = System.IO.Path.GetTempFileName() & ".map"
        Dim fill(127) As Byte
        For i As Integer = 0 To 127
            fill(i) = &H77
        Next i
        Dim tags As New List(Of Object) From {
            "weap", "weapons\pistol\pistol", WeapMeta(),
            "bitm", "weapons\pistol\bitmaps\pistol", Meta("weap", 0, 0, Ident(1)),
            "snd!", "sound\pistol\fire", Meta("bitm", 0, 0, Ident(7)),
            "bitm", "weapons\pistol\bitmaps\other", fill,
            "sbsp", "levels\test\bsp", Meta("bitm", 0, 0, Ident(2)),
            "itmc", "items\pistol", Meta(3, 0, 0, 30)}
        tags.AddRange(more)
        MakeMap(path, False, tags.ToArray())
        Return path
    End Function

    ''' <summary>
    ''' Answers the next modal dialogs until disposed: a file dialog gets the next of files in its
    ''' file-name box, a message box has its text kept in Messages; each is then accepted.
    ''' </summary>
    Function Answer(ByVal ParamArray files() As String) As Timer
        Dim queue As New Queue(Of String)(files)
        Dim t As New Timer()
        t.Interval = 100
        AddHandler t.Tick, Sub()
                               For Each f As Form In Application.OpenForms
                                   If f.Modal And Not f.AcceptButton Is Nothing Then
                                       Dim text As FieldInfo = f.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                                       If Not text Is Nothing Then Messages.Add(text.GetValue(f))
                                       For Each box As ComboBox In FindCombos(f)
                                           If box.DropDownStyle = ComboBoxStyle.DropDown And queue.Count > 0 Then box.Text = queue.Dequeue()
                                       Next box
                                       f.AcceptButton.PerformClick()
                                       Exit For
                                   End If
                               Next f
                           End Sub
        t.Start()
        Return t
    End Function

    Private Function FindCombos(ByVal c As Control) As List(Of ComboBox)
        Dim found As New List(Of ComboBox)
        For Each child As Control In c.Controls
            If TypeOf child Is ComboBox Then found.Add(child)
            found.AddRange(FindCombos(child))
        Next child
        Return found
    End Function

    ''' <summary>A new frmMain with the map opened through File > Open.</summary>
    Function OpenMap(ByVal path As String) As frmMain
        Dim frm As New frmMain()
        frm.Show()
        Using Answer(path)
            frm.mnuOpen.PerformClick()
        End Using
        Return frm
    End Function

    ''' <summary>Selects the tag of that name in the Tag Viewer.</summary>
    Sub SelectTag(ByVal frm As frmMain, ByVal name As String)
        For Each root As TreeNode In frm.trwTags.Nodes
            For Each node As TreeNode In root.Nodes
                If node.Text = name Then frm.trwTags.SelectedNode = node
            Next node
        Next root
    End Sub

    ''' <summary>Saves the tag's meta with Save Meta to a new .meta file, whose path it returns.</summary>
    Function SaveMeta(ByVal frm As frmMain, ByVal name As String) As String
        Dim meta As String = System.IO.Path.GetTempFileName() & ".meta"
        SelectTag(frm, name)
        Using Answer(meta)
            frm.cmbSave.PerformClick()
        End Using
        Return meta
    End Function

    ''' <summary>Runs a private Click handler of a form, such as lstDependencies_Click.</summary>
    Sub Click(ByVal frm As Object, ByVal handler As String)
        frm.GetType().GetMethod(handler, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, New Object() {frm, EventArgs.Empty})
    End Sub

    ''' <summary>
    ''' Copies the shipped plugins beside the test host, the program that Application.StartupPath
    ''' names in a test run, where XMLGUI looks for them.
    ''' </summary>
    Sub InstallPlugins()
        Dim target As String = System.IO.Path.Combine(Application.StartupPath, "Plugins")
        Dim source As String = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Plugins")
        If System.IO.Path.GetFullPath(target) = System.IO.Path.GetFullPath(source) Then Exit Sub
        Directory.CreateDirectory(target)
        File.Copy(System.IO.Path.Combine(source, "itmc.xml"), System.IO.Path.Combine(target, "itmc.xml"), True)
    End Sub

    Function ReadInt(ByVal path As String, ByVal offset As Integer) As Integer
        Return BitConverter.ToInt32(File.ReadAllBytes(path), offset)
    End Function
End Module
