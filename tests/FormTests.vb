''' <summary>
''' One test a job of shared/JOBS.md, through frmMain's menus, buttons and handlers, then the
''' error paths those jobs check. Each test writes its own map.
''' </summary>
Public Class FormTests

    <Fact>
    Public Sub Start_OpensTheMainWindowWithItsIcon_AndExitClosesIt()
        ' A WinForms timer ticks only while a message loop pumps on this thread, here inside
        ' frmMain.Main, and seen is set only in that tick.
        Dim seen As frmMain = Nothing
        Dim t As New Timer()
        t.Interval = 100
        AddHandler t.Tick, Sub()
                               t.Stop()
                               seen = Application.OpenForms.OfType(Of frmMain)().Last()
                               seen.mnuExit.PerformClick()
                           End Sub
        t.Start()
        frmMain.Main()
        Assert.NotNull(seen.Icon)
        Assert.True(seen.IsDisposed)
    End Sub

    <Fact>
    Public Sub Open_ShowsMapInformation_AndListsTagsByClass()
        Using frm As frmMain = OpenMap(StandardMap())
            ' MakeMap stores Magic + 0x128 at 0x100 and the count at 0x10C, so the labels should
            ' read index 0x128, six tags and Magic 40440000.
            Assert.Equal("PC Multiplayer Map : Blood Gulch", frm.Text.Substring(frm.Text.IndexOf(" - ") + 3))
            Assert.Equal("Index Offset - 0x128", frm.lblIndexOffset.Text)
            Assert.Equal("Number of Tags - 6", frm.lblNOTS.Text)
            Assert.Equal("Magic - 40440000", frm.lblMagic.Text)
            Dim bitmaps As TreeNode = frm.trwTags.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "[bitm] Bitmap")
            ' Children are sorted by name: tag 4, ...other, comes before tag 2, ...pistol, though
            ' it follows it in the index.
            Assert.Equal({"weapons\pistol\bitmaps\other", "weapons\pistol\bitmaps\pistol"}, bitmaps.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
            Assert.Equal(5, frm.trwTags.Nodes.Count)
            Assert.Contains("weap", frm.comT1.Items.Cast(Of String)())
        End Using
    End Sub

    <Fact>
    Public Sub Open_ACompressedMap_GivesAnError_AndLoadsNoTags()
        ' The compressed flag only makes MakeMap store a length at 0x8 one greater than the file's
        ' real size; every other byte matches a plain map.
        Dim path As String = System.IO.Path.GetTempFileName()
        MakeMap(path, True, "weap", "weapons\pistol\pistol", WeapMeta())
        ' Messages is cleared before OpenMap, so the error from its Open and the one from the
        ' second Open are both counted.
        Messages.Clear()
        Using frm As frmMain = OpenMap(path)
            Using Answer(path)
                frm.mnuOpen.PerformClick()
            End Using
            Assert.Equal({"Error: Map is Compressed!", "Error: Map is Compressed!"}, Messages)
            Assert.Equal(0, frm.trwTags.Nodes.Count)
        End Using
    End Sub

    <Fact>
    Public Sub Close_ClearsTheWindow()
        Dim path As String = StandardMap()
        Using frm As frmMain = OpenMap(path)
            SelectTag(frm, "weapons\pistol\pistol")
            ' Save Changes after Close must write nothing, so the bytes are compared across both
            ' clicks; the title must then equal that of a frmMain that never opened a map.
            Dim before() As Byte = File.ReadAllBytes(path)
            frm.mnuClose.PerformClick()
            frm.cmbSaveTag.PerformClick()
            Assert.Equal(before, File.ReadAllBytes(path))
            Using blank As New frmMain()
                Assert.Equal(blank.Text, frm.Text)
            End Using
            Assert.Equal(0, frm.trwTags.Nodes.Count)
            Assert.Equal("Number of Tags - ", frm.lblNOTS.Text)
            Assert.Equal(0, frm.comT1.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub About_OpensTheAboutWindow_AndOKClosesIt()
        Using frm As New frmMain()
            frm.itmAbout.PerformClick()
            Dim about As frmABout = Application.OpenForms.OfType(Of frmABout)().Single()
            ' Application.ProductVersion, which frmABout shows, is read from this assembly's
            ' AssemblyInformationalVersion attribute when it has one.
            Assert.Equal("Version " & GetType(frmMain).Assembly.GetCustomAttribute(Of AssemblyInformationalVersionAttribute)().InformationalVersion, about.lblVersion.Text)
            about.btnOK.PerformClick()
            Assert.Empty(Application.OpenForms.OfType(Of frmABout)())
        End Using
    End Sub

    <Fact>
    Public Sub SelectTag_ShowsTagInformation_AndListsItsDependencies()
        ' A seventh tag, big, adds a 64 KiB meta at 0x1110; as the last meta it ends the file at
        ' 0x11110, so its size is 0x10000, 65536.
        Using frm As frmMain = OpenMap(StandardMap("bitm", "big", New Byte(&HFFFF) {}))
            SelectTag(frm, "weapons\pistol\pistol")
            Assert.Equal("weapons\pistol\pistol", frm.txtFilename.Text)
            Assert.Equal("weap", frm.comT1.Text)
            ' The weap's entry is at 0x128 and its meta pointer 0x14 into it, hence 0x13C; that
            ' pointer is Magic + 0x1000, shown as little-endian bytes.
            Assert.Equal("Offset - 0x13C", frm.lblOffset.Text)
            Assert.Equal("Value - 00 10 44 40", frm.lblValue.Text)
            Assert.Equal("Meta Offset - 0x1000", frm.lblMetaOffset.Text)
            Assert.Equal("Meta Size - 80 bytes", frm.lblMetaSize.Text)
            Assert.Equal("Identifier - E0000001", frm.lblIdent.Text)
            ' WeapMeta has references at +0, +32, +48 and +64, listed in that order; +48 holds -1
            ' and +64 holds 0x12345678, an ident no tag has.
            Assert.Equal({"bitm - weapons\pistol\bitmaps\pistol", "snd! - sound\pistol\fire", "bitm - Nulled Out", "bitm - Unknown Dependency"}, frm.lstDependencies.Items.Cast(Of String)())

            ' A tag clicked while a meta is scanned is not selected.
            Dim t As New Timer()
            ' With a 1 ms interval the tick can fall during the scan of big's 64 KiB, and the size
            ' label must still describe big afterwards.
            t.Interval = 1
            AddHandler t.Tick, Sub()
                                   t.Stop()
                                   SelectTag(frm, "weapons\pistol\pistol")
                               End Sub
            t.Start()
            SelectTag(frm, "big")
            Assert.Equal("Meta Size - 65536 bytes", frm.lblMetaSize.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SelectTag_AnSbspShowsMetaSizeZero_AndIsNotScanned()
        Using frm As frmMain = OpenMap(StandardMap())
            SelectTag(frm, "weapons\pistol\pistol")
            ' The weap goes first so the list is filled; the sbsp's meta refers to tag 2, yet the
            ' list must end empty, so it is cleared without a scan.
            SelectTag(frm, "levels\test\bsp")
            Assert.Equal("Meta Size - 0 bytes", frm.lblMetaSize.Text)
            Assert.Equal(0, frm.lstDependencies.Items.Count)
        End Using
    End Sub

    <Fact>
    Public Sub SwapDependency_WritesTheChosenIdent_AndNulledOutWritesMinusOne()
        Dim path As String = StandardMap()
        Using frm As frmMain = OpenMap(path)
            SelectTag(frm, "weapons\pistol\pistol")
            frm.lstDependencies.SelectedIndex = 0
            ' Setting SelectedIndex raises no Click, so the private handler is invoked by
            ' reflection.
            Click(frm, "lstDependencies_Click")
            Assert.Equal({"weapons\pistol\bitmaps\other", "weapons\pistol\bitmaps\pistol", "Nulled Out"}, frm.cmbDependToSwap.Items.Cast(Of String)())
            Assert.Equal("weapons\pistol\bitmaps\pistol", frm.cmbDependToSwap.Text)
            Messages.Clear()
            frm.cmbDependToSwap.SelectedIndex = 0
            Using Answer()
                frm.btnSwapDepend.PerformClick()
            End Using
            Assert.Equal({"Swapping dependencies done!"}, Messages)
            ' The reference at +0 keeps its ident at +12, file offset 0x100C; picking other writes
            ' Ident(4), 0xE0000004, and relabels the list entry.
            Assert.Equal(Ident(4), ReadInt(path, &H100C))
            Assert.Equal("bitm - weapons\pistol\bitmaps\other", frm.lstDependencies.Items(0))

            frm.cmbDependToSwap.SelectedIndex = 2
            Using Answer()
                frm.btnSwapDepend.PerformClick()
            End Using
            Assert.Equal(-1, ReadInt(path, &H100C))
            Assert.Equal("bitm - Nulled Out", frm.lstDependencies.Items(0))
        End Using
    End Sub

    <Fact>
    Public Sub SwapDependency_PressedWithNoDependencyChosen_LeavesTheMapFreeForSaveChanges()
        Dim path As String = StandardMap()
        Using frm As frmMain = OpenMap(path)
            SelectTag(frm, "weapons\pistol\pistol")
            ' With no dependency chosen and no Answer running, this press must open no dialog; the
            ' save below can write only if the press left the map file closed.
            frm.btnSwapDepend.PerformClick()
            frm.comT1.SelectedItem = "bitm"
            frm.cmbSaveTag.PerformClick()
            ' Classes are stored reversed, so bitm in the weap's entry at 0x128 reads mtib.
            Assert.Equal("mtib", Encoding.ASCII.GetString(File.ReadAllBytes(path), &H128, 4))
        End Using
    End Sub

    <Fact>
    Public Sub SaveChanges_WritesClassesAndFilename_AndKeepsAClassThatIsNotFourCharacters()
        Dim path As String = StandardMap()
        Using frm As frmMain = OpenMap(path)
            SelectTag(frm, "weapons\pistol\bitmaps\other")
            frm.comT1.SelectedItem = "snd!"
            ' An empty second class is not four characters, so 0x18C, tag 4's second class, must
            ' keep the -1 MakeMap wrote.
            frm.comT2.SelectedIndex = -1
            frm.txtFilename.Text = "sound\new"
            frm.cmbSaveTag.PerformClick()
            Dim map() As Byte = File.ReadAllBytes(path)
            Assert.Equal("!dns", Encoding.ASCII.GetString(map, &H188, 4))
            Assert.Equal(-1, BitConverter.ToInt32(map, &H18C))
            Dim sounds As TreeNode = frm.trwTags.Nodes.Cast(Of TreeNode)().Single(Function(n) n.Text = "[snd!] Sound")
            Assert.Contains("sound\new", sounds.Nodes.Cast(Of TreeNode)().Select(Function(n) n.Text))
            Dim saved() As Byte = File.ReadAllBytes(path)
            ' Saving again with nothing edited must leave every byte as it is.
            frm.cmbSaveTag.PerformClick()
            Assert.Equal(saved, File.ReadAllBytes(path))

            SelectTag(frm, "levels\test\bsp")
            ' The new name has the old one's length; items\pistol follows it in the name table
            ' after one zero byte and must still read the same.
            frm.txtFilename.Text = "levels\test\bsq"
            frm.cmbSaveTag.PerformClick()
            Assert.Equal({"items\pistol", "levels\test\bsq"}, frm.trwTags.Nodes.Cast(Of TreeNode)().Where(Function(n) n.Text.StartsWith("[sbsp]") Or n.Text.StartsWith("[itmc]")).Select(Function(n) n.Nodes(0).Text))
        End Using
    End Sub

    <Fact>
    Public Sub SaveMeta_WritesTheMeta_AndItsReflexivesAndDependencies()
        Dim meta As String
        Using frm As frmMain = OpenMap(StandardMap())
            ' Pressed with no tag selected and outside Answer, Save Meta must open no dialog, or
            ' the test would wait on it.
            frm.cmbSave.PerformClick()
            meta = SaveMeta(frm, "weapons\pistol\pistol")
        End Using
        Assert.Equal(WeapMeta(), File.ReadAllBytes(meta))
        ' Each .data line gives a reference's ident offset with its target's name and class, or
        ' the reflexive's offset and its target relative to the meta, 0x1040 - 0x1000 = 64; the -1
        ' and unknown references are left out.
        Assert.Equal({"Dependency|12|weapons\pistol\bitmaps\pistol|bitm", "Reflexive|20|64", "Dependency|44|sound\pistol\fire|snd!"}, File.ReadAllLines(meta & ".data"))
    End Sub

    <Fact>
    Public Sub RecursiveSaving_SavesEveryDependency_EndsCycles_AndKeepsNamesInTheFolder()
        Dim root As String = Directory.CreateDirectory(System.IO.Path.Combine(System.IO.Path.GetTempPath(), Guid.NewGuid().ToString())).FullName
        Dim target As String = Directory.CreateDirectory(System.IO.Path.Combine(root, "out")).FullName
        ' Tag 7, ..\..\escaped, is what the snd! refers to, and the bitm refers back to the weap;
        ' each tag reached is saved once with a .data, and nothing for tag 7 may appear under
        ' root.
        Using frm As frmMain = OpenMap(StandardMap("bitm", "..\..\escaped", Meta(0)))
            SelectTag(frm, "weapons\pistol\pistol")
            frm.chkRecursive.Checked = True
            frm.FBD.SelectedPath = target
            Using Answer()
                frm.cmbSave.PerformClick()
            End Using
        End Using
        Dim saved = Directory.GetFiles(root, "*", SearchOption.AllDirectories).Select(Function(f) f.Substring(target.Length + 1)).OrderBy(Function(f) f)
        Assert.Equal({"sound/pistol/fire[snd!].meta", "sound/pistol/fire[snd!].meta.data",
                      "weapons/pistol/bitmaps/pistol[bitm].meta", "weapons/pistol/bitmaps/pistol[bitm].meta.data",
                      "weapons/pistol/pistol[weap].meta", "weapons/pistol/pistol[weap].meta.data"}, saved)
    End Sub

    <Fact>
    Public Sub InjectMeta_WritesTheMeta_ZeroFillsTheRest_RebasesReflexives_AndRepointsDependencies()
        Dim path As String = StandardMap()
        Dim meta As String
        Using frm As frmMain = OpenMap(path)
            meta = SaveMeta(frm, "weapons\pistol\pistol")
            Dim saved() As Byte = File.ReadAllBytes(meta)
            ' Offset 12 holds the first bitm reference's ident; spoiling it with 0xBADF00D shows
            ' injection rewrites it from the .data name, back to Ident(2).
            BitConverter.GetBytes(&HBADF00D).CopyTo(saved, 12)
            File.WriteAllBytes(meta, saved)
            Dim before() As Byte = File.ReadAllBytes(path)
            SelectTag(frm, "weapons\pistol\bitmaps\other")
            Using Answer(meta)
                frm.cmbInject.PerformClick()
            End Using
            Dim map() As Byte = File.ReadAllBytes(path)
            Dim expected() As Byte = WeapMeta()
            ' Tag 4's 128 bytes at 0x1070 take the 80; the reflexive's 64 is rebased to Magic +
            ' 0x1070 + 0x40 = 0x404410B0, the other 48 bytes become zero, and the sbsp's meta from
            ' 0x10F0 is untouched.
            BitConverter.GetBytes(Magic + &H1070 + 64).CopyTo(expected, 20)
            Assert.Equal(expected, map.Skip(&H1070).Take(80))
            Assert.Equal(New Byte(47) {}, map.Skip(&H10C0).Take(48))
            Assert.Equal(before.Skip(&H10F0), map.Skip(&H10F0))
            Assert.Contains("bitm - weapons\pistol\bitmaps\pistol", frm.lstDependencies.Items.Cast(Of String)())

            Dim other As String = StandardMap()
            Using Answer(other)
                frm.mnuOpen.PerformClick()
            End Using
            ' A newly opened map has no tag selected, so injecting must leave it unchanged; below,
            ' with no map open at all, the press must just complete.
            before = File.ReadAllBytes(other)
            Using Answer(meta)
                frm.cmbInject.PerformClick()
            End Using
            Assert.Equal(before, File.ReadAllBytes(other))
        End Using
        Using blank As New frmMain()
            blank.Show()
            Using Answer(meta)
                blank.cmbInject.PerformClick()
            End Using
        End Using
    End Sub

    <Fact>
    Public Sub InjectMeta_ALargerMetaIsRefused_AndTheMapIsUnchanged()
        Dim path As String = StandardMap()
        Using frm As frmMain = OpenMap(path)
            Dim meta As String = SaveMeta(frm, "weapons\pistol\pistol")
            Dim before() As Byte = File.ReadAllBytes(path)
            ' The weap's 80-byte meta cannot fit the bitm's 16 bytes, so the first message is the
            ' refusal and the map stays the same.
            SelectTag(frm, "weapons\pistol\bitmaps\pistol")
            Messages.Clear()
            Using Answer(meta)
                frm.cmbInject.PerformClick()
            End Using
            Assert.Equal("Meta being injected is larger than the current meta. Cannot inject.", Messages(0))
            Assert.Equal(before, File.ReadAllBytes(path))
        End Using
    End Sub

    <Fact>
    Public Sub TagEditor_ShowsAndSavesThePluginValues_AndTheTitleSwitchesBack()
        Dim path As String = StandardMap()
        InstallPlugins()
        Using blank As New frmMain()
            ' Toggling the title twice on a window with no map must not fail.
            Click(blank, "lblMetaEditorTitle_Click")
            Click(blank, "lblMetaEditorTitle_Click")
        End Using
        Using frm As frmMain = OpenMap(path)
            Click(frm, "lblMetaEditorTitle_Click")
            Assert.Equal("Tag Editor", frm.lblMetaEditorTitle.Text)
            SelectTag(frm, "items\pistol")
            Assert.True(frm.p.Visible)
            Dim boxes = CType(frm.GUI, Control).Controls.OfType(Of TextBox)().ToList()
            ' The itmc meta at 0x1100 holds 3 at +0 and 30 at +0xC; XMLGUI adds a text box per
            ' plugin value, in plugin order, and one Save button.
            Assert.Equal({"3", "30"}, boxes.Select(Function(b) b.Text))
            boxes(1).Text = "45"
            CType(frm.GUI, Control).Controls.OfType(Of Button)().Single().PerformClick()
            Assert.Equal(45, BitConverter.ToInt16(File.ReadAllBytes(path), &H1100 + &HC))
            Click(frm, "lblMetaEditorTitle_Click")
            Assert.Equal("Dependency Swapper", frm.lblMetaEditorTitle.Text)
        End Using
    End Sub

    <Fact>
    Public Sub TagEditor_AClassWithoutAPluginHidesThePanel()
        InstallPlugins()
        Using frm As frmMain = OpenMap(StandardMap())
            Click(frm, "lblMetaEditorTitle_Click")
            ' The itmc goes first so the panel is shown; the weap, whose class has no plugin, must
            ' then hide it, XMLGUI leaving TagHandled False.
            SelectTag(frm, "items\pistol")
            SelectTag(frm, "weapons\pistol\pistol")
            Assert.False(frm.p.Visible)
        End Using
    End Sub
End Class
