' Holds every user setting as one shared Settings object and saves it to, or restores it from, a
' single per-user file. Instance creates a default object on first read, and the four Load and
' Save methods swap or write that object. The XML pair goes through XmlSerializer, which reads and
' writes public read/write properties, so Color values travel through string twin properties. The
' binary pair goes through BinaryFormatter, which restores private fields directly, and on reading
' it lets through only the types that SettingsBinder allows. Both pairs use the path from
' GetSettingPath, so the XML and binary methods read and write the same file.
Imports System.Runtime.Serialization.Formatters.Binary

''' <summary>
''' Serializable is what lets BinaryFormatter write this class in SaveToBinaryFile; without it that
''' call throws a SerializationException.
''' </summary>
<Serializable()> _
Public Class Settings
    Private _UserID As String = ""
    Public Property UserID() As String
        Get
            Return _UserID
        End Get
        Set(ByVal Value As String)
            _UserID = Value
        End Set
    End Property
    Private _UserKey As String = ""
    Public Property UserKey() As String
        Get
            Return _UserKey
        End Get
        Set(ByVal Value As String)
            _UserKey = Value
        End Set
    End Property

    Private _ExpandedID As String = ""
    Public Property ExpandedID() As String
        Get
            Return _ExpandedID
        End Get
        Set(ByVal Value As String)
            _ExpandedID = Value
        End Set
    End Property
    Private _ExpandedKey As String = ""
    Public Property ExpandedKey() As String
        Get
            Return _ExpandedKey
        End Get
        Set(ByVal Value As String)
            _ExpandedKey = Value
        End Set
    End Property
    Private _ExpandedFlag As Boolean = False
    Public Property ExpandedFlag() As Boolean
        Get
            Return _ExpandedFlag
        End Get
        Set(ByVal Value As Boolean)
            _ExpandedFlag = Value
        End Set
    End Property
    ''' <summary>
    ''' A new object starts with this flag True; a loaded file brings back whatever value was saved.
    ''' </summary>
    Private _SharewareFlag As Boolean = True
    Public Property SharewareFlag() As Boolean
        Get
            Return _SharewareFlag
        End Get
        Set(ByVal Value As Boolean)
            _SharewareFlag = Value
        End Set
    End Property

    Private _SoftwareID As Integer = 38
    Public Property SoftwareID() As Integer
        Get
            Return _SoftwareID
        End Get
        Set(ByVal Value As Integer)
            _SoftwareID = Value
        End Set
    End Property

    ''' <summary>
    ''' Taken from the running assembly's version each time an object is constructed; loading a file
    ''' then overwrites it with the number that was saved.
    ''' </summary>
    Private _MajorVersionNo As Integer = My.Application.Info.Version.Major
    Public Property MajorVersionNo() As Integer
        Get
            Return _MajorVersionNo
        End Get
        Set(ByVal Value As Integer)
            _MajorVersionNo = Value
        End Set
    End Property
    Private _SoftwareString As String = "BMfT"
    Public Property SoftwareString() As String
        Get
            Return _SoftwareString
        End Get
        Set(ByVal Value As String)
            _SoftwareString = Value
        End Set
    End Property
    Private _URL As String = "http://software.example/"
    Public Property URL() As String
        Get
            Return _URL
        End Get
        Set(ByVal Value As String)
            _URL = Value
        End Set
    End Property

    Private _TrialTime As Integer = 30
    Public Property TrialTime() As Integer
        Get
            Return _TrialTime
        End Get
        Set(ByVal Value As Integer)
            _TrialTime = Value
        End Set
    End Property

    Private _PrintKind As Integer = 9
    Public Property PrintKind() As Integer
        Get
            Return _PrintKind
        End Get
        Set(ByVal Value As Integer)
            _PrintKind = Value
        End Set
    End Property
    ' Mono lists most papers (A4 too) as Custom: there the name tells the chosen one apart (SetpdDocument).
    <Runtime.Serialization.OptionalField()> _
    Private _PrintPaperName As String = ""
    ''' <summary>
    ''' Because the field is marked OptionalField, a binary file without this field still loads
    ''' rather than throwing.
    ''' </summary>
    Public Property PrintPaperName() As String
        Get
            Return _PrintPaperName
        End Get
        Set(ByVal Value As String)
            _PrintPaperName = Value
        End Set
    End Property
    Private _PrintLandscape As Boolean = True
    Public Property PrintLandscape() As Boolean
        Get
            Return _PrintLandscape
        End Get
        Set(ByVal Value As Boolean)
            _PrintLandscape = Value
        End Set
    End Property
    Private _PrintLeftMargin As Integer = 40
    Public Property PrintLeftMargin() As Integer
        Get
            Return _PrintLeftMargin
        End Get
        Set(ByVal Value As Integer)
            _PrintLeftMargin = Value
        End Set
    End Property
    Private _PrintRightMargin As Integer = 40
    Public Property PrintRightMargin() As Integer
        Get
            Return _PrintRightMargin
        End Get
        Set(ByVal Value As Integer)
            _PrintRightMargin = Value
        End Set
    End Property
    Private _PrintTopMargin As Integer = 40
    Public Property PrintTopMargin() As Integer
        Get
            Return _PrintTopMargin
        End Get
        Set(ByVal Value As Integer)
            _PrintTopMargin = Value
        End Set
    End Property
    Private _DefaultViewIndex As Integer = 0
    Public Property DefaultViewIndex() As Integer
        Get
            Return _DefaultViewIndex
        End Get
        Set(ByVal Value As Integer)
            _DefaultViewIndex = Value
        End Set
    End Property

    Private _PrintBottomMargin As Integer = 40
    Public Property PrintBottomMargin() As Integer
        Get
            Return _PrintBottomMargin
        End Get
        Set(ByVal Value As Integer)
            _PrintBottomMargin = Value
        End Set
    End Property


    Private _RecordColumnWidth As Integer = 95
    Public Property RecordColumnWidth() As Integer
        Get
            Return _RecordColumnWidth
        End Get
        Set(ByVal Value As Integer)
            _RecordColumnWidth = Value
        End Set
    End Property

    Private _LapColumnWidth As Integer = 70
    Public Property LapColumnWidth() As Integer
        Get
            Return _LapColumnWidth
        End Get
        Set(ByVal Value As Integer)
            _LapColumnWidth = Value
        End Set
    End Property

    Private _ViewLapFlag As Boolean = True
    Public Property ViewLapFlag() As Boolean
        Get
            Return _ViewLapFlag
        End Get
        Set(ByVal Value As Boolean)
            _ViewLapFlag = Value
        End Set
    End Property
    Private _ViewLapHeight As Integer = 130
    Public Property ViewLapHeight() As Integer
        Get
            Return _ViewLapHeight
        End Get
        Set(ByVal Value As Integer)
            _ViewLapHeight = Value
        End Set
    End Property
    Private _LoginFlag As Boolean = False
    Public Property LoginFlag() As Boolean
        Get
            Return _LoginFlag
        End Get
        Set(ByVal Value As Boolean)
            _LoginFlag = Value
        End Set
    End Property

    Private _CreateBackupFlag As Boolean = True
    Public Property CreateBackupFlag() As Boolean
        Get
            Return _CreateBackupFlag
        End Get
        Set(ByVal Value As Boolean)
            _CreateBackupFlag = Value
        End Set
    End Property

    ''' <summary>
    ''' The default array has 18 entries (dlgSetup saves the events chosen), and the indexed form throws
    ''' IndexOutOfRangeException outside its bounds. The array setter keeps the caller's array reference
    ''' rather than a copy.
    ''' </summary>
    Private _IndivisualView As Integer() = New Integer(17) {1, 2, 3, 4, 5, 6, _
                                                            7, 8, 9, 10, 11, 12, _
                                                            13, 14, 15, 16, 17, 18}
    ''' <summary>
    ''' The whole-array form is the one XmlSerializer writes, so the XML file holds all the entries
    ''' as a list.
    ''' </summary>
    Public Property IndivisualView() As Integer()
        Get
            Return _IndivisualView
        End Get
        Set(ByVal Value As Integer())
            _IndivisualView = Value
        End Set
    End Property

    ''' <summary>
    ''' Reads or writes one slot of the array that is current now, so after the array setter
    ''' replaces it, the valid indexes follow the new array's length.
    ''' </summary>
    Public Property IndivisualView(ByVal Index As Integer) As Integer
        Get
            Return _IndivisualView(Index)
        End Get
        Set(ByVal Value As Integer)
            _IndivisualView(Index) = Value
        End Set
    End Property
    ''' <summary>
    ''' Same default and the same whole-array and indexed forms as IndivisualView, but a separate
    ''' array, so changing one view leaves the other alone.
    ''' </summary>
    Private _RaceView As Integer() = New Integer(17) {1, 2, 3, 4, 5, 6, _
                                                            7, 8, 9, 10, 11, 12, _
                                                            13, 14, 15, 16, 17, 18}
    Public Property RaceView() As Integer()
        Get
            Return _RaceView
        End Get
        Set(ByVal Value As Integer())
            _RaceView = Value
        End Set
    End Property

    Public Property RaceView(ByVal Index As Integer) As Integer
        Get
            Return _RaceView(Index)
        End Get
        Set(ByVal Value As Integer)
            _RaceView(Index) = Value
        End Set
    End Property
    Private _RowsDefaultBackColor As Color = Color.AliceBlue
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property RowsDefaultBackColor() As Color
        Get
            Return _RowsDefaultBackColor
        End Get
        Set(ByVal Value As Color)
            _RowsDefaultBackColor = Value
        End Set
    End Property
    ''' <summary>
    ''' RowsDefaultBackColor as the XML method saves it: Color has no settable members for XmlSerializer.
    ''' </summary>
    Public Property RowsDefaultBackColorHtml() As String
        Get
            ' ToHtml gives a name for a known colour and #RRGGBB otherwise, with alpha dropped:
            ' AliceBlue gives "AliceBlue" and FromArgb(1, 2, 3) gives "#010203".
            Return ColorTranslator.ToHtml(_RowsDefaultBackColor)
        End Get
        Set(ByVal Value As String)
            ' FromHtml takes either form back, so a round trip of a named colour gives the same
            ' named Color; a string it cannot parse makes it throw, which fails the whole XML
            ' load.
            _RowsDefaultBackColor = ColorTranslator.FromHtml(Value)
        End Set
    End Property
    ''' <summary>
    ''' Ten default colours, so the indexed GraphColor accepts 0 to 9 until a different-length array
    ''' is set.
    ''' </summary>
    Private _GraphColor As Color() = New Color(9) {Color.Red, Color.Blue, Color.Green, Color.Purple, Color.HotPink, _
                                                  Color.SkyBlue, Color.Orange, Color.Brown, Color.Gray, Color.LightGreen}
    <System.Xml.Serialization.XmlIgnore()> _
    Public Property GraphColor() As Color()
        Get
            Return _GraphColor
        End Get
        Set(ByVal Value As Color())
            _GraphColor = Value
        End Set
    End Property
    ''' <summary>
    ''' GraphColor as the XML method saves it, by name, as the graph reads the colours back.
    ''' </summary>
    Public Property GraphColorHtml() As String()
        Get
            ' Each colour is converted separately and the result is a new array, so changing the
            ' returned strings does not change the stored colours.
            Return Array.ConvertAll(_GraphColor, AddressOf ColorTranslator.ToHtml)
        End Get
        Set(ByVal Value As String())
            ' Replaces the whole array with one Color per string, so the stored length becomes the
            ' length of the incoming array.
            _GraphColor = Array.ConvertAll(Value, AddressOf ColorTranslator.FromHtml)
        End Set
    End Property
    Public Property GraphColor(ByVal Index As Integer) As Color
        Get
            Return _GraphColor(Index)
        End Get
        Set(ByVal Value As Color)
            _GraphColor(Index) = Value
        End Set
    End Property

    ''' <summary>
    ''' Two entries, index 0 and 1, stored as text in the form hours:minutes:seconds.hundredths;
    ''' nothing here checks that a value keeps that form.
    ''' </summary>
    Private _GraphRecord As String() = New String(1) {"0:00:10.00", "0:01:00.00"}
    Public Property GraphRecord(ByVal Index As Integer) As String
        Get
            Return _GraphRecord(Index)
        End Get
        Set(ByVal Value As String)
            _GraphRecord(Index) = Value
        End Set
    End Property
    ''' <summary>
    ''' Worked out when the object is constructed: the entry at index 0 is the same month one year
    ''' before now, and the entry at index 1 is the current month, both formatted as year then month
    ''' with the Japanese year and month markers.
    ''' </summary>
    Private _GraphScope As String() = New String(1) {(Now.AddYears(-1)).ToString("yyyy年MM月"), (Now.ToString("yyyy年MM月"))}

    Public Property GraphScope(ByVal Index As Integer) As String
        Get
            Return _GraphScope(Index)
        End Get
        Set(ByVal Value As String)
            _GraphScope(Index) = Value
        End Set
    End Property
    Private _GraphXLineVisible As Boolean = False
    Public Property GraphXLineVisible() As Boolean
        Get
            Return _GraphXLineVisible
        End Get
        Set(ByVal Value As Boolean)
            _GraphXLineVisible = Value
        End Set
    End Property
    Private _GraphNameVisible As Boolean = False
    Public Property GraphNameVisible() As Boolean
        Get
            Return _GraphNameVisible
        End Get
        Set(ByVal Value As Boolean)
            _GraphNameVisible = Value
        End Set
    End Property
    Private _GraphRecordVisible As Boolean = False
    Public Property GraphRecordVisible() As Boolean
        Get
            Return _GraphRecordVisible
        End Get
        Set(ByVal Value As Boolean)
            _GraphRecordVisible = Value
        End Set
    End Property
    ''' <summary>
    ''' Each of the three date scopes has two entries, 0 and 1, and defaults to a span far wider
    ''' than any real record, so that nothing is excluded until a narrower range is chosen.
    ''' </summary>
    Private _BesttimeScope As DateTime() = New DateTime(1) {New DateTime(1900, 1, 1), New DateTime(2099, 12, 31)}
    ''' <summary>
    ''' Any index other than 0 or 1 throws IndexOutOfRangeException.
    ''' </summary>
    Public Property BesttimeScope(ByVal Index As Integer) As DateTime
        Get
            Return _BesttimeScope(Index)
        End Get
        Set(ByVal Value As DateTime)
            _BesttimeScope(Index) = Value
        End Set
    End Property
    '個人用範囲の指定（日付）
    Private _IndivisualScope As DateTime() = New DateTime(1) {New DateTime(1900, 1, 1), New DateTime(2099, 12, 31)}
    Public Property IndivisualScope(ByVal Index As Integer) As DateTime
        Get
            Return _IndivisualScope(Index)
        End Get
        Set(ByVal Value As DateTime)
            _IndivisualScope(Index) = Value
        End Set
    End Property
    '大会用範囲の指定（日付）
    Private _RaceScope As DateTime() = New DateTime(1) {New DateTime(1900, 1, 1), New DateTime(2099, 12, 31)}
    Public Property RaceScope(ByVal Index As Integer) As DateTime
        Get
            Return _RaceScope(Index)
        End Get
        Set(ByVal Value As DateTime)
            _RaceScope(Index) = Value
        End Set
    End Property
    <System.Xml.Serialization.XmlIgnore()> _
    Public Shared Property Instance() As Settings
        Get
            ' Lazy creation: code that reads Instance before any Load call gets a fresh object
            ' with every default above.
            If _instance Is Nothing Then _instance = New Settings
            Return _instance
        End Get
        Set(ByVal Value As Settings)
            ' Load methods use this setter to replace the shared object; setting Nothing makes the
            ' next read build a fresh default object.
            _instance = Value
        End Set
    End Property

    <NonSerialized()> _
    Private Shared _instance As Settings

    ''' <summary>
    ''' The file must already exist, because FileMode.Open throws FileNotFoundException otherwise;
    ''' Instance is only replaced after Deserialize succeeds, so a failed load keeps the current
    ''' settings.
    ''' </summary>
    Public Shared Sub LoadFromXmlFile()
        Dim SettingPath As String = GetSettingPath()
        Dim obj As Object
        Using stream As New System.IO.FileStream(SettingPath, System.IO.FileMode.Open, IO.FileAccess.Read)
            ' XmlSerializer builds the object through the implicit parameterless constructor and
            ' then sets the properties from the file, so anything missing from the file keeps its
            ' initializer value.
            Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(Settings))
            obj = serializer.Deserialize(stream)
        End Using
        ' The cast throws InvalidCastException if the file does not hold a Settings object, which
        ' again leaves Instance as it was.
        Instance = CType(obj, Settings)
    End Sub

    Public Shared Sub SaveToXmlFile()
        Dim SettingPath As String = GetSettingPath()
        ' FileMode.Create truncates an existing file and makes a new one, but nothing here creates
        ' the folder from GetSettingPath, so it must already exist.
        Dim stream As New System.IO.FileStream(SettingPath, System.IO.FileMode.Create, IO.FileAccess.Write)
        Dim serializer As New System.Xml.Serialization.XmlSerializer(GetType(Settings))
        ' Reading Instance here creates a default object if none has been loaded or set, so saving
        ' before loading writes the defaults.
        serializer.Serialize(stream, Instance)
        stream.Close()
    End Sub
    Public Shared Sub LoadFromBinaryFile()
        Dim SettingPath As String = GetSettingPath()
        Dim obj As Object
        Using stream As New System.IO.FileStream(SettingPath, System.IO.FileMode.Open, IO.FileAccess.Read)
            ' BinaryFormatter restores private fields without running the initializers, so field
            ' values come from the file rather than from the defaults above.
            Dim f As New BinaryFormatter
            ' The binder is consulted for each type named in the stream, so any type outside its
            ' list stops the load before an object is built.
            f.Binder = New SettingsBinder
            obj = f.Deserialize(stream)
        End Using
        ' As in the XML load, Instance changes only when deserializing and casting both succeed.
        Instance = CType(obj, Settings)
    End Sub

    Public Shared Sub SaveToBinaryFile()
        Dim SettingPath As String = GetSettingPath()
        Dim stream As New System.IO.FileStream(SettingPath, System.IO.FileMode.Create, IO.FileAccess.Write)
        Dim f As New BinaryFormatter
        ' Writes every instance field of the object, including the private arrays that only the
        ' indexed properties expose; _instance is shared, so it is not part of what is written.
        f.Serialize(stream, Instance)
        stream.Close()
    End Sub
    ''' <summary>
    ''' Example: with CompanyName C and ProductName P, the path is the roaming application data
    ''' folder, then C\P\P.config.
    ''' </summary>
    Public Shared Function GetSettingPath() As String
        Dim Folder As String = System.IO.Path.Combine( _
              Environment.GetFolderPath(Environment.SpecialFolder.ApplicationData), _
              Application.CompanyName & "\" & Application.ProductName)
        Dim FileName As String = Application.ProductName & ".config"
        Return System.IO.Path.Combine(Folder, FileName)
    End Function

    'Allows only the types that make up the settings to be read from a binary file
    Private NotInheritable Class SettingsBinder
        Inherits System.Runtime.Serialization.SerializationBinder

        ''' <summary>
        ''' Only the type name is compared; the assembly name passed in plays no part in the
        ''' decision.
        ''' </summary>
        Public Overrides Function BindToType(ByVal assemblyName As String, ByVal typeName As String) As Type
            ' Stripping "[]" lets an array of an allowed type through: "System.Int32[]" becomes
            ' "System.Int32", which matches GetType(Integer).FullName.
            Dim elementName As String = typeName.Replace("[]", "")
            Select Case elementName
                Case GetType(Settings).FullName, GetType(Color).FullName, GetType(Integer).FullName, _
                     GetType(String).FullName, GetType(DateTime).FullName, GetType(Boolean).FullName
                    ' Returning Nothing tells BinaryFormatter to resolve the type in its usual
                    ' way, so the binder only filters and never maps one type onto another.
                    Return Nothing
            End Select
            ' Every name outside the list ends the load here, and the exception reaches the caller
            ' of LoadFromBinaryFile with Instance unchanged.
            Throw New System.Runtime.Serialization.SerializationException("Unexpected type in settings file: " & typeName)
        End Function
    End Class

End Class
