''' <summary>
''' The open map's header values, filled by mnuOpen_Click and read throughout frmMain.
''' </summary>
Public Structure HaloMapStruct
    Public MapFile As String
    Public MapSystem As String
    Public MapType As String
    Public MapName As String
    Public MapLength As Long
    Public UncompLength As Integer
    Public MapVersion As Integer
    Public MapTypeNum As Integer
    Public IndexHeader As Integer
    Public NOTS As Integer
    Public HeaderLength As Integer
    Public IndexPointer As Integer
    Public Magic As Integer
    Public IndexOffset As Integer
    Public Compression As Boolean
End Structure

''' <summary>
''' The tag selected in the Tag Viewer.
''' </summary>
Public Structure TagInfoStruct
    Public TagNumber As Integer
    Public MetaOffset As Integer
    Public MetaSize As Integer
    Public Filename As String
    Public TagType1 As String
    Public TagType2 As String
    Public TagType3 As String
End Structure

''' <summary>
''' One entry of frmMain.Tags: a tag's filename and class.
''' </summary>
Public Structure FileNTag
    Public Filename As String
    Public Tag As String
End Structure
