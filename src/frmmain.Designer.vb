Partial Class frmMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.mnuFile = New System.Windows.Forms.MenuItem()
        Me.mnuOpen = New System.Windows.Forms.MenuItem()
        Me.mnuClose = New System.Windows.Forms.MenuItem()
        Me.mnuSep = New System.Windows.Forms.MenuItem()
        Me.mnuExit = New System.Windows.Forms.MenuItem()
        Me.mmuMain = New System.Windows.Forms.MainMenu()
        Me.MenuItem1 = New System.Windows.Forms.MenuItem()
        Me.itmAbout = New System.Windows.Forms.MenuItem()
        Me.ofdOpen = New System.Windows.Forms.OpenFileDialog()
        Me.trwTags = New System.Windows.Forms.TreeView()
        Me.lblTagViewerTitle = New System.Windows.Forms.Label()
        Me.lblMetaEditorTitle = New System.Windows.Forms.Label()
        Me.sfdSave = New System.Windows.Forms.SaveFileDialog()
        Me.lblMagic = New System.Windows.Forms.Label()
        Me.lblNOTS = New System.Windows.Forms.Label()
        Me.lblIndexOffset = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.chkRecursive = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cmbInject = New System.Windows.Forms.Button()
        Me.cmbSave = New System.Windows.Forms.Button()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.comT3 = New System.Windows.Forms.ComboBox()
        Me.comT2 = New System.Windows.Forms.ComboBox()
        Me.comT1 = New System.Windows.Forms.ComboBox()
        Me.lblTagInfoTitle = New System.Windows.Forms.Label()
        Me.lblMetaSize = New System.Windows.Forms.Label()
        Me.lblOffset = New System.Windows.Forms.Label()
        Me.lblValue = New System.Windows.Forms.Label()
        Me.lblIdent = New System.Windows.Forms.Label()
        Me.lblMetaOffset = New System.Windows.Forms.Label()
        Me.lbl3 = New System.Windows.Forms.Label()
        Me.lbl2 = New System.Windows.Forms.Label()
        Me.lbl1 = New System.Windows.Forms.Label()
        Me.lblTagTypes = New System.Windows.Forms.Label()
        Me.txtFilename = New System.Windows.Forms.TextBox()
        Me.lblFilename = New System.Windows.Forms.Label()
        Me.cmbSaveTag = New System.Windows.Forms.Button()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.FBD = New System.Windows.Forms.FolderBrowserDialog()
        Me.p2 = New System.Windows.Forms.Panel()
        Me.cmbDependToSwap = New System.Windows.Forms.ComboBox()
        Me.btnSwapDepend = New System.Windows.Forms.Button()
        Me.lstTagTypes = New System.Windows.Forms.ListBox()
        Me.cmbDependIdents = New System.Windows.Forms.ComboBox()
        Me.lblIdentToSwap = New System.Windows.Forms.Label()
        Me.lstDependInfo = New System.Windows.Forms.ListBox()
        Me.lstDependencies = New System.Windows.Forms.ListBox()
        Me.lblIdentSwap = New System.Windows.Forms.Label()
        Me.p = New System.Windows.Forms.Panel()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.p2.SuspendLayout()
        Me.SuspendLayout()
        '
        'mnuFile
        '
        Me.mnuFile.Index = 0
        Me.mnuFile.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuOpen, Me.mnuClose, Me.mnuSep, Me.mnuExit})
        Me.mnuFile.Text = "File"
        '
        'mnuOpen
        '
        Me.mnuOpen.Index = 0
        Me.mnuOpen.Text = "Open"
        '
        'mnuClose
        '
        Me.mnuClose.Index = 1
        Me.mnuClose.Text = "Close"
        '
        'mnuSep
        '
        Me.mnuSep.Index = 2
        Me.mnuSep.Text = "-"
        '
        'mnuExit
        '
        Me.mnuExit.Index = 3
        Me.mnuExit.Text = "Exit"
        '
        'mmuMain
        '
        Me.mmuMain.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.mnuFile, Me.MenuItem1})
        '
        'MenuItem1
        '
        Me.MenuItem1.Index = 1
        Me.MenuItem1.MenuItems.AddRange(New System.Windows.Forms.MenuItem() {Me.itmAbout})
        Me.MenuItem1.Text = "Help"
        '
        'itmAbout
        '
        Me.itmAbout.Index = 0
        Me.itmAbout.Text = "About"
        '
        'ofdOpen
        '
        Me.ofdOpen.Filter = "Halo Map File (*.map)|*.map"
        '
        'trwTags
        '
        Me.trwTags.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.trwTags.ImageIndex = -1
        Me.trwTags.Location = New System.Drawing.Point(208, 24)
        Me.trwTags.Name = "trwTags"
        Me.trwTags.PathSeparator = "|"
        Me.trwTags.SelectedImageIndex = -1
        Me.trwTags.Size = New System.Drawing.Size(208, 472)
        Me.trwTags.TabIndex = 23
        '
        'lblTagViewerTitle
        '
        Me.lblTagViewerTitle.BackColor = System.Drawing.Color.Black
        Me.lblTagViewerTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTagViewerTitle.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTagViewerTitle.ForeColor = System.Drawing.Color.White
        Me.lblTagViewerTitle.Location = New System.Drawing.Point(208, 8)
        Me.lblTagViewerTitle.Name = "lblTagViewerTitle"
        Me.lblTagViewerTitle.Size = New System.Drawing.Size(208, 17)
        Me.lblTagViewerTitle.TabIndex = 24
        Me.lblTagViewerTitle.Text = "Tag Viewer"
        Me.lblTagViewerTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMetaEditorTitle
        '
        Me.lblMetaEditorTitle.BackColor = System.Drawing.Color.Black
        Me.lblMetaEditorTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMetaEditorTitle.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblMetaEditorTitle.ForeColor = System.Drawing.Color.White
        Me.lblMetaEditorTitle.Location = New System.Drawing.Point(424, 8)
        Me.lblMetaEditorTitle.Name = "lblMetaEditorTitle"
        Me.lblMetaEditorTitle.Size = New System.Drawing.Size(256, 17)
        Me.lblMetaEditorTitle.TabIndex = 27
        Me.lblMetaEditorTitle.Text = "Dependency Swapper"
        Me.lblMetaEditorTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'sfdSave
        '
        Me.sfdSave.DefaultExt = "meta"
        Me.sfdSave.Filter = "Metadata File (*.meta)|*.meta"
        '
        'lblMagic
        '
        Me.lblMagic.BackColor = System.Drawing.Color.White
        Me.lblMagic.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMagic.Location = New System.Drawing.Point(16, 64)
        Me.lblMagic.Name = "lblMagic"
        Me.lblMagic.Size = New System.Drawing.Size(176, 17)
        Me.lblMagic.TabIndex = 49
        Me.lblMagic.Text = "Magic - "
        '
        'lblNOTS
        '
        Me.lblNOTS.BackColor = System.Drawing.Color.White
        Me.lblNOTS.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblNOTS.Location = New System.Drawing.Point(16, 48)
        Me.lblNOTS.Name = "lblNOTS"
        Me.lblNOTS.Size = New System.Drawing.Size(176, 17)
        Me.lblNOTS.TabIndex = 48
        Me.lblNOTS.Text = "Number of Tags - "
        '
        'lblIndexOffset
        '
        Me.lblIndexOffset.BackColor = System.Drawing.Color.White
        Me.lblIndexOffset.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblIndexOffset.Location = New System.Drawing.Point(16, 32)
        Me.lblIndexOffset.Name = "lblIndexOffset"
        Me.lblIndexOffset.Size = New System.Drawing.Size(176, 17)
        Me.lblIndexOffset.TabIndex = 47
        Me.lblIndexOffset.Text = "Index Offset - "
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Black
        Me.Label1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label1.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(8, 8)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(192, 17)
        Me.Label1.TabIndex = 50
        Me.Label1.Text = "Map Information"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.White
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Controls.Add(Me.chkRecursive)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.cmbInject)
        Me.Panel1.Controls.Add(Me.cmbSave)
        Me.Panel1.Location = New System.Drawing.Point(8, 392)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(192, 80)
        Me.Panel1.TabIndex = 52
        '
        'chkRecursive
        '
        Me.chkRecursive.Location = New System.Drawing.Point(8, 56)
        Me.chkRecursive.Name = "chkRecursive"
        Me.chkRecursive.Size = New System.Drawing.Size(176, 16)
        Me.chkRecursive.TabIndex = 53
        Me.chkRecursive.Text = "Recursive Meta Saving"
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Black
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(0, 0)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(192, 16)
        Me.Label2.TabIndex = 52
        Me.Label2.Text = "Meta Functions"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'cmbInject
        '
        Me.cmbInject.BackColor = System.Drawing.Color.FromArgb(CType(CType(168, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.cmbInject.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbInject.Location = New System.Drawing.Point(104, 24)
        Me.cmbInject.Name = "cmbInject"
        Me.cmbInject.Size = New System.Drawing.Size(80, 24)
        Me.cmbInject.TabIndex = 1
        Me.cmbInject.Text = "Inject Meta"
        '
        'cmbSave
        '
        Me.cmbSave.BackColor = System.Drawing.Color.FromArgb(CType(CType(168, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.cmbSave.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbSave.Location = New System.Drawing.Point(8, 24)
        Me.cmbSave.Name = "cmbSave"
        Me.cmbSave.Size = New System.Drawing.Size(80, 24)
        Me.cmbSave.TabIndex = 0
        Me.cmbSave.Text = "Save Meta"
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.White
        Me.Panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel2.Controls.Add(Me.comT3)
        Me.Panel2.Controls.Add(Me.comT2)
        Me.Panel2.Controls.Add(Me.comT1)
        Me.Panel2.Controls.Add(Me.lblTagInfoTitle)
        Me.Panel2.Controls.Add(Me.lblMetaSize)
        Me.Panel2.Controls.Add(Me.lblOffset)
        Me.Panel2.Controls.Add(Me.lblValue)
        Me.Panel2.Controls.Add(Me.lblIdent)
        Me.Panel2.Controls.Add(Me.lblMetaOffset)
        Me.Panel2.Controls.Add(Me.lbl3)
        Me.Panel2.Controls.Add(Me.lbl2)
        Me.Panel2.Controls.Add(Me.lbl1)
        Me.Panel2.Controls.Add(Me.lblTagTypes)
        Me.Panel2.Controls.Add(Me.txtFilename)
        Me.Panel2.Controls.Add(Me.lblFilename)
        Me.Panel2.Controls.Add(Me.cmbSaveTag)
        Me.Panel2.Location = New System.Drawing.Point(8, 96)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(192, 288)
        Me.Panel2.TabIndex = 53
        '
        'comT3
        '
        Me.comT3.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comT3.Location = New System.Drawing.Point(40, 136)
        Me.comT3.Name = "comT3"
        Me.comT3.Size = New System.Drawing.Size(144, 21)
        Me.comT3.Sorted = True
        Me.comT3.TabIndex = 37
        '
        'comT2
        '
        Me.comT2.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comT2.Location = New System.Drawing.Point(40, 112)
        Me.comT2.Name = "comT2"
        Me.comT2.Size = New System.Drawing.Size(144, 21)
        Me.comT2.Sorted = True
        Me.comT2.TabIndex = 36
        '
        'comT1
        '
        Me.comT1.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.comT1.Location = New System.Drawing.Point(40, 88)
        Me.comT1.Name = "comT1"
        Me.comT1.Size = New System.Drawing.Size(144, 21)
        Me.comT1.Sorted = True
        Me.comT1.TabIndex = 35
        '
        'lblTagInfoTitle
        '
        Me.lblTagInfoTitle.BackColor = System.Drawing.Color.Black
        Me.lblTagInfoTitle.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTagInfoTitle.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTagInfoTitle.ForeColor = System.Drawing.Color.White
        Me.lblTagInfoTitle.Location = New System.Drawing.Point(0, 0)
        Me.lblTagInfoTitle.Name = "lblTagInfoTitle"
        Me.lblTagInfoTitle.Size = New System.Drawing.Size(192, 17)
        Me.lblTagInfoTitle.TabIndex = 34
        Me.lblTagInfoTitle.Text = "Tag Information"
        Me.lblTagInfoTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblMetaSize
        '
        Me.lblMetaSize.BackColor = System.Drawing.Color.White
        Me.lblMetaSize.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMetaSize.Location = New System.Drawing.Point(8, 216)
        Me.lblMetaSize.Name = "lblMetaSize"
        Me.lblMetaSize.Size = New System.Drawing.Size(176, 17)
        Me.lblMetaSize.TabIndex = 33
        Me.lblMetaSize.Text = "Meta Size - "
        '
        'lblOffset
        '
        Me.lblOffset.BackColor = System.Drawing.Color.White
        Me.lblOffset.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblOffset.Location = New System.Drawing.Point(8, 168)
        Me.lblOffset.Name = "lblOffset"
        Me.lblOffset.Size = New System.Drawing.Size(176, 17)
        Me.lblOffset.TabIndex = 32
        Me.lblOffset.Text = "Offset - "
        '
        'lblValue
        '
        Me.lblValue.BackColor = System.Drawing.Color.White
        Me.lblValue.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblValue.Location = New System.Drawing.Point(8, 184)
        Me.lblValue.Name = "lblValue"
        Me.lblValue.Size = New System.Drawing.Size(176, 17)
        Me.lblValue.TabIndex = 31
        Me.lblValue.Text = "Value - "
        '
        'lblIdent
        '
        Me.lblIdent.BackColor = System.Drawing.Color.White
        Me.lblIdent.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblIdent.Location = New System.Drawing.Point(8, 232)
        Me.lblIdent.Name = "lblIdent"
        Me.lblIdent.Size = New System.Drawing.Size(176, 17)
        Me.lblIdent.TabIndex = 30
        Me.lblIdent.Text = "Identifier - "
        '
        'lblMetaOffset
        '
        Me.lblMetaOffset.BackColor = System.Drawing.Color.White
        Me.lblMetaOffset.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblMetaOffset.Location = New System.Drawing.Point(8, 200)
        Me.lblMetaOffset.Name = "lblMetaOffset"
        Me.lblMetaOffset.Size = New System.Drawing.Size(176, 17)
        Me.lblMetaOffset.TabIndex = 29
        Me.lblMetaOffset.Text = "Meta Offset - "
        '
        'lbl3
        '
        Me.lbl3.BackColor = System.Drawing.Color.White
        Me.lbl3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl3.Location = New System.Drawing.Point(24, 136)
        Me.lbl3.Name = "lbl3"
        Me.lbl3.Size = New System.Drawing.Size(17, 20)
        Me.lbl3.TabIndex = 28
        Me.lbl3.Text = "3"
        Me.lbl3.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl2
        '
        Me.lbl2.BackColor = System.Drawing.Color.White
        Me.lbl2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl2.Location = New System.Drawing.Point(24, 112)
        Me.lbl2.Name = "lbl2"
        Me.lbl2.Size = New System.Drawing.Size(17, 20)
        Me.lbl2.TabIndex = 27
        Me.lbl2.Text = "2"
        Me.lbl2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lbl1
        '
        Me.lbl1.BackColor = System.Drawing.Color.White
        Me.lbl1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbl1.Location = New System.Drawing.Point(24, 88)
        Me.lbl1.Name = "lbl1"
        Me.lbl1.Size = New System.Drawing.Size(17, 20)
        Me.lbl1.TabIndex = 26
        Me.lbl1.Text = "1"
        Me.lbl1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'lblTagTypes
        '
        Me.lblTagTypes.BackColor = System.Drawing.Color.White
        Me.lblTagTypes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblTagTypes.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.lblTagTypes.Location = New System.Drawing.Point(8, 72)
        Me.lblTagTypes.Name = "lblTagTypes"
        Me.lblTagTypes.Size = New System.Drawing.Size(56, 17)
        Me.lblTagTypes.TabIndex = 25
        Me.lblTagTypes.Text = "Tag Types"
        '
        'txtFilename
        '
        Me.txtFilename.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtFilename.Location = New System.Drawing.Point(24, 40)
        Me.txtFilename.Name = "txtFilename"
        Me.txtFilename.Size = New System.Drawing.Size(160, 20)
        Me.txtFilename.TabIndex = 24
        Me.txtFilename.Text = ""
        '
        'lblFilename
        '
        Me.lblFilename.BackColor = System.Drawing.Color.White
        Me.lblFilename.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblFilename.Location = New System.Drawing.Point(8, 24)
        Me.lblFilename.Name = "lblFilename"
        Me.lblFilename.Size = New System.Drawing.Size(56, 17)
        Me.lblFilename.TabIndex = 23
        Me.lblFilename.Text = "Filename"
        '
        'cmbSaveTag
        '
        Me.cmbSaveTag.BackColor = System.Drawing.Color.FromArgb(CType(CType(168, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(234, Byte), Integer))
        Me.cmbSaveTag.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.cmbSaveTag.Location = New System.Drawing.Point(48, 256)
        Me.cmbSaveTag.Name = "cmbSaveTag"
        Me.cmbSaveTag.Size = New System.Drawing.Size(96, 24)
        Me.cmbSaveTag.TabIndex = 0
        Me.cmbSaveTag.Text = "Save Changes"
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.White
        Me.Panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel3.Location = New System.Drawing.Point(8, 24)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(192, 64)
        Me.Panel3.TabIndex = 54
        '
        'FBD
        '
        Me.FBD.Description = "Choose the directory to extract the recursive meta."
        '
        'p2
        '
        Me.p2.BackColor = System.Drawing.Color.White
        Me.p2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.p2.Controls.Add(Me.cmbDependToSwap)
        Me.p2.Controls.Add(Me.btnSwapDepend)
        Me.p2.Controls.Add(Me.lstTagTypes)
        Me.p2.Controls.Add(Me.cmbDependIdents)
        Me.p2.Controls.Add(Me.lblIdentToSwap)
        Me.p2.Controls.Add(Me.lstDependInfo)
        Me.p2.Controls.Add(Me.lstDependencies)
        Me.p2.Controls.Add(Me.lblIdentSwap)
        Me.p2.Location = New System.Drawing.Point(424, 24)
        Me.p2.Name = "p2"
        Me.p2.Size = New System.Drawing.Size(256, 472)
        Me.p2.TabIndex = 56
        '
        'cmbDependToSwap
        '
        Me.cmbDependToSwap.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbDependToSwap.Location = New System.Drawing.Point(8, 416)
        Me.cmbDependToSwap.Name = "cmbDependToSwap"
        Me.cmbDependToSwap.Size = New System.Drawing.Size(240, 21)
        Me.cmbDependToSwap.TabIndex = 55
        '
        'btnSwapDepend
        '
        Me.btnSwapDepend.BackColor = System.Drawing.Color.FromArgb(CType(CType(160, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(235, Byte), Integer))
        Me.btnSwapDepend.FlatStyle = System.Windows.Forms.FlatStyle.Flat
        Me.btnSwapDepend.Location = New System.Drawing.Point(88, 440)
        Me.btnSwapDepend.Name = "btnSwapDepend"
        Me.btnSwapDepend.Size = New System.Drawing.Size(80, 24)
        Me.btnSwapDepend.TabIndex = 54
        Me.btnSwapDepend.Text = "Swap"
        '
        'lstTagTypes
        '
        Me.lstTagTypes.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstTagTypes.Location = New System.Drawing.Point(496, 304)
        Me.lstTagTypes.Name = "lstTagTypes"
        Me.lstTagTypes.Size = New System.Drawing.Size(72, 106)
        Me.lstTagTypes.TabIndex = 48
        Me.lstTagTypes.Visible = False
        '
        'cmbDependIdents
        '
        Me.cmbDependIdents.Location = New System.Drawing.Point(432, 376)
        Me.cmbDependIdents.Name = "cmbDependIdents"
        Me.cmbDependIdents.Size = New System.Drawing.Size(208, 21)
        Me.cmbDependIdents.TabIndex = 52
        Me.cmbDependIdents.Visible = False
        '
        'lblIdentToSwap
        '
        Me.lblIdentToSwap.BackColor = System.Drawing.Color.White
        Me.lblIdentToSwap.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblIdentToSwap.Location = New System.Drawing.Point(8, 400)
        Me.lblIdentToSwap.Name = "lblIdentToSwap"
        Me.lblIdentToSwap.Size = New System.Drawing.Size(240, 17)
        Me.lblIdentToSwap.TabIndex = 53
        Me.lblIdentToSwap.Text = "Dependency to Swap With"
        '
        'lstDependInfo
        '
        Me.lstDependInfo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstDependInfo.Location = New System.Drawing.Point(432, 368)
        Me.lstDependInfo.Name = "lstDependInfo"
        Me.lstDependInfo.Size = New System.Drawing.Size(208, 28)
        Me.lstDependInfo.TabIndex = 49
        Me.lstDependInfo.Visible = False
        '
        'lstDependencies
        '
        Me.lstDependencies.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lstDependencies.HorizontalScrollbar = True
        Me.lstDependencies.Location = New System.Drawing.Point(8, 24)
        Me.lstDependencies.Name = "lstDependencies"
        Me.lstDependencies.Size = New System.Drawing.Size(240, 366)
        Me.lstDependencies.TabIndex = 51
        '
        'lblIdentSwap
        '
        Me.lblIdentSwap.BackColor = System.Drawing.Color.White
        Me.lblIdentSwap.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblIdentSwap.Location = New System.Drawing.Point(8, 8)
        Me.lblIdentSwap.Name = "lblIdentSwap"
        Me.lblIdentSwap.Size = New System.Drawing.Size(240, 17)
        Me.lblIdentSwap.TabIndex = 50
        Me.lblIdentSwap.Text = "Dependencies"
        '
        'p
        '
        Me.p.BackColor = System.Drawing.Color.White
        Me.p.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.p.Location = New System.Drawing.Point(424, 24)
        Me.p.Name = "p"
        Me.p.Size = New System.Drawing.Size(256, 472)
        Me.p.TabIndex = 59
        Me.p.Visible = False
        '
        'frmMain
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(168, Byte), Integer), CType(CType(204, Byte), Integer), CType(CType(236, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(690, 507)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.lblMagic)
        Me.Controls.Add(Me.lblNOTS)
        Me.Controls.Add(Me.lblIndexOffset)
        Me.Controls.Add(Me.lblMetaEditorTitle)
        Me.Controls.Add(Me.lblTagViewerTitle)
        Me.Controls.Add(Me.trwTags)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.p2)
        Me.Controls.Add(Me.p)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.Menu = Me.mmuMain
        Me.Name = "frmMain"
        Me.Text = "Halo Hacker Tools"
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.p2.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblFilename As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents mnuOpen As System.Windows.Forms.MenuItem
    Friend WithEvents mnuFile As System.Windows.Forms.MenuItem
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents comT2 As System.Windows.Forms.ComboBox
    Friend WithEvents chkRecursive As System.Windows.Forms.CheckBox
    Friend WithEvents mnuClose As System.Windows.Forms.MenuItem
    Friend WithEvents mnuSep As System.Windows.Forms.MenuItem
    Friend WithEvents p As System.Windows.Forms.Panel
    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents ofdOpen As System.Windows.Forms.OpenFileDialog
    Friend WithEvents mmuMain As System.Windows.Forms.MainMenu
    Friend WithEvents lblIdentSwap As System.Windows.Forms.Label
    Friend WithEvents lblTagViewerTitle As System.Windows.Forms.Label
    Friend WithEvents lblMetaEditorTitle As System.Windows.Forms.Label
    Public WithEvents trwTags As System.Windows.Forms.TreeView
    Friend WithEvents lblMagic As System.Windows.Forms.Label
    Friend WithEvents lblNOTS As System.Windows.Forms.Label
    Friend WithEvents lblIndexOffset As System.Windows.Forms.Label
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents FBD As System.Windows.Forms.FolderBrowserDialog
    Friend WithEvents itmAbout As System.Windows.Forms.MenuItem
    Friend WithEvents lstDependencies As System.Windows.Forms.ListBox
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents comT1 As System.Windows.Forms.ComboBox
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents cmbInject As System.Windows.Forms.Button
    Friend WithEvents cmbSave As System.Windows.Forms.Button
    Friend WithEvents sfdSave As System.Windows.Forms.SaveFileDialog
    Friend WithEvents cmbSaveTag As System.Windows.Forms.Button
    Friend WithEvents lblMetaSize As System.Windows.Forms.Label
    Friend WithEvents lblOffset As System.Windows.Forms.Label
    Friend WithEvents p2 As System.Windows.Forms.Panel
    Friend WithEvents lblValue As System.Windows.Forms.Label
    Friend WithEvents lstDependInfo As System.Windows.Forms.ListBox
    Friend WithEvents lblIdent As System.Windows.Forms.Label
    Friend WithEvents lblMetaOffset As System.Windows.Forms.Label
    Friend WithEvents lbl3 As System.Windows.Forms.Label
    Friend WithEvents lblTagInfoTitle As System.Windows.Forms.Label
    Friend WithEvents lbl2 As System.Windows.Forms.Label
    Friend WithEvents lbl1 As System.Windows.Forms.Label
    Friend WithEvents lblTagTypes As System.Windows.Forms.Label
    Friend WithEvents txtFilename As System.Windows.Forms.TextBox
    Friend WithEvents btnSwapDepend As System.Windows.Forms.Button
    Friend WithEvents lstTagTypes As System.Windows.Forms.ListBox
    Friend WithEvents cmbDependToSwap As System.Windows.Forms.ComboBox
    Friend WithEvents comT3 As System.Windows.Forms.ComboBox
    Friend WithEvents lblIdentToSwap As System.Windows.Forms.Label
    Friend WithEvents cmbDependIdents As System.Windows.Forms.ComboBox

End Class
