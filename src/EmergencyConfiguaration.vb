' Exposes named settings stored in an XDocument as typed, bindable properties. Each property finds
' the first "var" element whose name attribute matches a fixed key, reads or rewrites that
' element's value attribute, and raises PropertyChanged after every write. Edits change only the
' in-memory document until Save writes it out. Instances come only from the two Load functions,
' which wrap either a file or an already-parsed document.
Imports System.ComponentModel
Imports System.Xml
Imports System.Xml.Linq

Public Class EmergencyConfiguaration
    Implements INotifyPropertyChanged

    ''' <summary>
    ''' Private, so callers must go through Load; the instance keeps the given document itself, so
    ''' later edits through the properties also show up in that XDocument.
    ''' </summary>
    Private Sub New(xdoc As XDocument)
        Me.Document = xdoc
    End Sub

    ''' <summary>
    ''' The single source of truth: no property caches a value, so every get and set queries this
    ''' tree again.
    ''' </summary>
    Private ReadOnly Document As XDocument

    Public Property Language As String
        Get
            ' Every "var" element in the document must carry a name attribute, since the filter
            ' reads it unguarded. If several share a name, the first in document order wins. If
            ' none match, a String getter like this one returns Nothing.
            Return (From t In Me.Document.Descendants("var") Where t.Attribute("name").Value = "s_language" Select t.Attribute("value").Value).FirstOrDefault()
        End Get
        Set(value As String)
            ' The query selects the XAttribute object rather than its text, so assigning to it
            ' edits the document in place. With no matching element attr is Nothing and the
            ' assignment throws.
            Dim attr = (From t In Me.Document.Descendants("var") Where t.Attribute("name").Value = "s_language" Select t.Attribute("value")).FirstOrDefault()
            attr.Value = value
            ' Raised on every set, even when the new value equals the old one.
            RaisePropertyChanged("Language")
        End Set
    End Property

    Public Property Shoot As String
        Get
            Return (From t In Me.Document.Descendants("var") Where t.Attribute("name").Value = "e4_shooter_power" Select t.Attribute("value").Value).FirstOrDefault()
        End Get
        Set(value As String)
            Dim attr = (From t In Me.Document.Descendants("var") Where t.Attribute("name").Value = "e4_shooter_power" Select t.Attribute("value")).FirstOrDefault()
            attr.Value = value
            RaisePropertyChanged("Shoot")
        End Set
    End Property

    Public Property Difficulty As Integer
        Get
            ' Parsing uses the current culture. A missing key gives Integer.Parse a Nothing and
            ' throws, and non-numeric text throws too, so these getters assume the key is present
            ' and holds a whole number.
            Return Integer.Parse((From t In Me.Document.Descendants("var") Where t.Attribute("name").Value = "e4_difficulty" Select t.Attribute("value").Value).FirstOrDefault())
        End Get
        Set(value As Integer)
            Dim attr = (From t In Me.Document.Descendants("var") Where t.Attribute("name").Value = "e4_difficulty" Select t.Attribute("value")).FirstOrDefault()
            attr.Value = value
            RaisePropertyChanged("Difficulty")
        End Set
    End Property

    Public Property Reflet As Integer
        Get
            Return Integer.Parse((From t In Me.Document.Descendants("var") Where t.Attribute("name").Value = "e4_doocclusion" Select t.Attribute("value").Value).FirstOrDefault())
        End Get
        Set(value As Integer)
            Dim attr = (From t In Me.Document.Descendants("var") Where t.Attribute("name").Value = "e4_doocclusion" Select t.Attribute("value")).FirstOrDefault()
            attr.Value = value
            RaisePropertyChanged("Reflet")
        End Set
    End Property

    Public Property Fastcopy As Integer
        Get
            Return Integer.Parse((From t In Me.Document.Descendants("var") Where t.Attribute("name").Value = "e4_mbfastcopy" Select t.Attribute("value").Value).FirstOrDefault())
        End Get
        Set(value As Integer)
            Dim attr = (From t In Me.Document.Descendants("var") Where t.Attribute("name").Value = "e4_mbfastcopy" Select t.Attribute("value")).FirstOrDefault()
            attr.Value = value
            RaisePropertyChanged("Fastcopy")
        End Set
    End Property

    Public Property MinCameraZ As Double
        Get
            ' The file's numbers use a dot whatever the machine's culture; the setter writes them
            ' back the same way.
            Return Double.Parse((From t In Me.Document.Descendants("var") Where t.Attribute("name").Value = "e4_mincamz" Select t.Attribute("value").Value).FirstOrDefault(), CultureInfo.InvariantCulture)
        End Get
        Set(value As Double)
            Dim attr = (From t In Me.Document.Descendants("var") Where t.Attribute("name").Value = "e4_mincamz" Select t.Attribute("value")).FirstOrDefault()
            ' For example, 12.5 is stored as "12.5" under any culture, so the getter's invariant
            ' parse reads back exactly what was written.
            attr.Value = value.ToString(CultureInfo.InvariantCulture)
            RaisePropertyChanged("MinCameraZ")
        End Set
    End Property

    Public Property MaxCameraZ As Double
        Get
            Return Double.Parse((From t In Me.Document.Descendants("var") Where t.Attribute("name").Value = "e4_maxcamz" Select t.Attribute("value").Value).FirstOrDefault(), CultureInfo.InvariantCulture)
        End Get
        Set(value As Double)
            Dim attr = (From t In Me.Document.Descendants("var") Where t.Attribute("name").Value = "e4_maxcamz" Select t.Attribute("value")).FirstOrDefault()
            attr.Value = value.ToString(CultureInfo.InvariantCulture)
            RaisePropertyChanged("MaxCameraZ")
        End Set
    End Property

    Public Property MinCampitch As Double
        Get
            Return Double.Parse((From t In Me.Document.Descendants("var") Where t.Attribute("name").Value = "e4_mincampitch" Select t.Attribute("value").Value).FirstOrDefault(), CultureInfo.InvariantCulture)
        End Get
        Set(value As Double)
            Dim attr = (From t In Me.Document.Descendants("var") Where t.Attribute("name").Value = "e4_mincampitch" Select t.Attribute("value")).FirstOrDefault()
            attr.Value = value.ToString(CultureInfo.InvariantCulture)
            RaisePropertyChanged("MinCampitch")
        End Set
    End Property

    Public Property MaxCampitch As Double
        Get
            Return Double.Parse((From t In Me.Document.Descendants("var") Where t.Attribute("name").Value = "e4_maxcampitch" Select t.Attribute("value").Value).FirstOrDefault(), CultureInfo.InvariantCulture)
        End Get
        Set(value As Double)
            Dim attr = (From t In Me.Document.Descendants("var") Where t.Attribute("name").Value = "e4_maxcampitch" Select t.Attribute("value")).FirstOrDefault()
            attr.Value = value.ToString(CultureInfo.InvariantCulture)
            RaisePropertyChanged("MaxCampitch")
        End Set
    End Property

    Public Property Width As Integer
        Get
            ' Width and Heigth are separate keys and are updated independently, so a binding sees
            ' two PropertyChanged events when both change.
            Return Integer.Parse((From t In Me.Document.Descendants("var") Where t.Attribute("name").Value = "r_xres" Select t.Attribute("value").Value).FirstOrDefault())
        End Get
        Set(value As Integer)
            Dim attr = (From t In Me.Document.Descendants("var") Where t.Attribute("name").Value = "r_xres" Select t.Attribute("value")).FirstOrDefault()
            attr.Value = value
            RaisePropertyChanged("Width")
        End Set
    End Property

    Public Property Heigth As Integer
        Get
            Return Integer.Parse((From t In Me.Document.Descendants("var") Where t.Attribute("name").Value = "r_yres" Select t.Attribute("value").Value).FirstOrDefault())
        End Get
        Set(value As Integer)
            Dim attr = (From t In Me.Document.Descendants("var") Where t.Attribute("name").Value = "r_yres" Select t.Attribute("value")).FirstOrDefault()
            attr.Value = value
            RaisePropertyChanged("Heigth")
        End Set
    End Property

    Public Property PlayerName As String
        Get
            Return (From t In Me.Document.Descendants("var") Where t.Attribute("name").Value = "e4_playername" Select t.Attribute("value").Value).FirstOrDefault()
        End Get
        Set(value As String)
            Dim attr = (From t In Me.Document.Descendants("var") Where t.Attribute("name").Value = "e4_playername" Select t.Attribute("value")).FirstOrDefault()
            attr.Value = value
            RaisePropertyChanged("PlayerName")
        End Set
    End Property

    ''' <summary>
    ''' Listeners get the property's own name, such as "MinCameraZ", not the XML key, so data
    ''' binding resolves against these property names.
    ''' </summary>
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged

    Private Sub RaisePropertyChanged(ByVal propertyName As String)
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub

    ''' <summary>
    ''' Writes the whole current tree, overwriting fileName. Nothing tracks whether anything
    ''' changed, so saving without edits still rewrites the file.
    ''' </summary>
    Public Sub Save(ByVal fileName As String)
        Dim settings As New XmlWriterSettings
        ' UnicodeEncoding is UTF-16, so the file is written as UTF-16 rather than UTF-8, and any
        ' XML declaration the writer emits names that encoding.
        settings.Encoding = New System.Text.UnicodeEncoding
        settings.Indent = True

        ' The Using block disposes the writer, which flushes and closes the file before Save
        ' returns.
        Using writer As XmlWriter = XmlWriter.Create(fileName, settings)
            Me.Document.Save(writer)
        End Using
    End Sub

    Public Shared Function Load(ByVal fileName As String) As EmergencyConfiguaration
        ' XDocument.Load throws if the file is missing or is not well-formed XML. Keys are not
        ' checked here, so a file lacking a setting only fails when that property is read or
        ' written.
        Return Load(XDocument.Load(fileName))
    End Function

    ''' <summary>
    ''' Wraps the given tree without validating it, so an in-memory document can be handed in
    ''' directly.
    ''' </summary>
    Public Shared Function Load(ByVal document As XDocument) As EmergencyConfiguaration
        Return New EmergencyConfiguaration(document)
    End Function

End Class
