Namespace XMLLib

    ''' <summary>
    ''' The Tag Editor panel. It lists the values that the plugin of the tag's class names
    ''' (Plugins\class.xml beside the program: value elements with a name, a type, Int32 or Int16,
    ''' and an offset in bytes from the meta's start), each read from the map, and its Save button
    ''' writes the edited values back at the same places. A class without a plugin leaves
    ''' TagHandled False.
    ''' </summary>
    Public Class XMLGUI
        Inherits System.Windows.Forms.UserControl

        Public TagHandled As Boolean
        Private MapFile As String
        Private MetaOffset As Integer
        Private WithEvents btnSave As Button

        Public Sub New(ByVal HaloMap As HaloMapStruct, ByVal TagType As String, ByVal TagNumber As Integer, ByVal MetaOffset As Integer)
            MyBase.New()
            Dim Plugin As String = Application.StartupPath & "\Plugins\" & TagType & ".xml"
            If Not File.Exists(Plugin) Then Exit Sub
            TagHandled = True
            Me.MapFile = HaloMap.MapFile
            Me.MetaOffset = MetaOffset
            Me.BackColor = Color.White
            Me.Size = New Size(254, 470)
            Dim doc As New XmlDocument()
            doc.Load(Plugin)
            Dim reader As BinaryReader
            Dim fs As New FileStream(MapFile, FileMode.Open)
            reader = New BinaryReader(fs)
            Dim top As Integer = 8
            For Each value As XmlElement In doc.DocumentElement.SelectNodes("value")
                Dim lbl As New Label()
                lbl.BorderStyle = BorderStyle.FixedSingle
                lbl.Location = New Point(8, top)
                lbl.Size = New Size(240, 17)
                lbl.Text = value.GetAttribute("name")
                Dim txt As New TextBox()
                txt.BorderStyle = BorderStyle.FixedSingle
                txt.Location = New Point(8, top + 16)
                txt.Size = New Size(240, 20)
                txt.Tag = value
                reader.BaseStream.Seek(MetaOffset + CInt(value.GetAttribute("offset")), SeekOrigin.Begin)
                If value.GetAttribute("type") = "Int16" Then
                    txt.Text = reader.ReadInt16()
                Else
                    txt.Text = reader.ReadInt32()
                End If
                Controls.Add(lbl)
                Controls.Add(txt)
                top = top + 48
            Next value
            reader.Close()
            fs.Close()
            btnSave = New Button()
            btnSave.BackColor = Color.FromArgb(160, 204, 235)
            btnSave.FlatStyle = FlatStyle.Flat
            btnSave.Location = New Point(88, 440)
            btnSave.Size = New Size(80, 24)
            btnSave.Text = "Save"
            Controls.Add(btnSave)
        End Sub

        Public Sub Unload()
            Me.Dispose()
        End Sub

        Private Sub btnSave_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.Click
            Dim writer As BinaryWriter
            Dim fs As New FileStream(MapFile, FileMode.Open)
            writer = New BinaryWriter(fs)
            For Each txt As Control In Controls
                If TypeOf txt.Tag Is XmlElement Then
                    writer.BaseStream.Seek(MetaOffset + CInt(txt.Tag.GetAttribute("offset")), SeekOrigin.Begin)
                    If txt.Tag.GetAttribute("type") = "Int16" Then
                        writer.Write(CShort(txt.Text))
                    Else
                        writer.Write(CInt(txt.Text))
                    End If
                End If
            Next txt
            writer.Close()
            fs.Close()
        End Sub
    End Class

End Namespace
