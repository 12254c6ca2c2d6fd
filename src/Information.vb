' Keeps the launcher's settings and its version and download information as one bindable object,
' and stores that object as an XML file. Each property setter writes its backing field and then
' raises PropertyChanged with the property's name, so bound UI refreshes. Save serializes the
' whole instance with XmlSerializer. The shared load reads a file back into a new instance. Only
' the public read/write properties take part in the XML round trip.
Imports System.ComponentModel
Imports System.IO
Imports System.Xml.Serialization

Public Class Information
    Implements INotifyPropertyChanged
    Private fieldGameDirectory As String
    Private fieldVersionClient As String
    Private fieldVersionServer As String
    ''' <summary>
    ''' The list starts as Nothing, so callers must assign a list before adding images to it.
    ''' </summary>
    Private fieldImages As List(Of XmlImage)
    ''' <summary>
    ''' Both Date fields hold Date.MinValue until they are assigned or loaded.
    ''' </summary>
    Private fieldNextUpdate As Date
    Private fieldLastCheck As Date
    Private fieldDowloadLink As String
    ''' <summary>
    ''' UpdateAuto and Intro start as True and Langue starts as "fr". XmlSerializer builds instances
    ''' with the parameterless constructor, so these initializers also give the value for any
    ''' element missing from a loaded file.
    ''' </summary>
    Private fieldUpdateAuto As Boolean = True
    ''' <summary>
    ''' With no initializer, ZoomLevel starts at Normal because it is the first enum member, with
    ''' value 0.
    ''' </summary>
    Private fieldZoomLevel As Zoom
    Private fieldIntro As Boolean = True
    Private fieldVersionLauncherServer As String
    Private fieldProductCode As String
    Private fieldLangue As String = "fr"
    Private fieldVersionLiteServer As String
    Private fieldVersionLiteClient As String
    Private fieldDowloadLinkLite As String

    Public Property ZoomLevel As Zoom
        Set(value As Zoom)
            fieldZoomLevel = value
            ' Each setter passes its property name as a string literal. That string must match the
            ' property name exactly, or bindings to the property will not refresh, so it must be
            ' changed along with any rename.
            RaisePropertyChanged("ZoomLevel")
        End Set
        Get
            Return fieldZoomLevel
        End Get
    End Property
    Property VersionClient As String
        Set(value As String)
            fieldVersionClient = value
            RaisePropertyChanged("VersionClient")
        End Set
        Get
            Return fieldVersionClient
        End Get

    End Property
    Property VersionServer As String
        Set(value As String)
            fieldVersionServer = value
            RaisePropertyChanged("VersionServer")
        End Set
        Get
            Return fieldVersionServer
        End Get

    End Property
    Property VersionLiteClient As String
        Set(value As String)
            fieldVersionLiteClient = value
            RaisePropertyChanged("VersionLiteClient")
        End Set
        Get
            Return fieldVersionLiteClient
        End Get
    End Property
    Property VersionLiteServer As String
        Set(value As String)
            fieldVersionLiteServer = value
            RaisePropertyChanged("VersionLiteServer")
        End Set
        Get
            Return fieldVersionLiteServer
        End Get
    End Property
    Property ProductCode As String
        Set(value As String)
            fieldProductCode = value
            RaisePropertyChanged("ProductCode")
        End Set
        Get
            Return fieldProductCode
        End Get
    End Property
    Property VersionLauncherServer As String
        Set(value As String)
            fieldVersionLauncherServer = value
            RaisePropertyChanged("VersionLauncherServer")
        End Set
        Get
            Return fieldVersionLauncherServer
        End Get
    End Property
    Property GameDirectory As String
        Set(value As String)
            fieldGameDirectory = value
            RaisePropertyChanged("GameDirectory")
        End Set
        Get
            Return fieldGameDirectory
        End Get

    End Property
    ''' <summary>
    ''' Assigning a new list raises PropertyChanged, but adding or removing items inside the
    ''' existing list raises nothing.
    ''' </summary>
    Property Images As List(Of XmlImage)
        Set(value As List(Of XmlImage))
            fieldImages = value
            RaisePropertyChanged("Images")
        End Set
        Get
            Return fieldImages
        End Get

    End Property
    Property NextUpdate As Date
        Set(value As Date)
            fieldNextUpdate = value
            RaisePropertyChanged("NextUpdate")
        End Set
        Get
            Return fieldNextUpdate
        End Get
    End Property
    Property LastCheck As Date
        Set(value As Date)
            fieldLastCheck = value
            RaisePropertyChanged("LastCheck")
        End Set
        Get
            Return fieldLastCheck
        End Get
    End Property
    Property DowloadLink As String
        Set(value As String)
            fieldDowloadLink = value
            RaisePropertyChanged("DowloadLink")
        End Set
        Get
            Return fieldDowloadLink
        End Get
    End Property
    Property DowloadLinkLite As String
        Set(value As String)
            fieldDowloadLinkLite = value
            RaisePropertyChanged("DowloadLinkLite")
        End Set
        Get
            Return fieldDowloadLinkLite
        End Get
    End Property
    Property UpdateAuto As Boolean
        Set(value As Boolean)
            fieldUpdateAuto = value
            RaisePropertyChanged("UpdateAuto")
        End Set
        Get
            Return fieldUpdateAuto
        End Get
    End Property
    Property Intro As Boolean
        Set(value As Boolean)
            fieldIntro = value
            RaisePropertyChanged("Intro")
        End Set
        Get
            Return fieldIntro
        End Get
    End Property
    Property Langue As String
        Set(value As String)
            fieldLangue = value
            RaisePropertyChanged("Langue")
        End Set
        Get
            Return fieldLangue
        End Get
    End Property
    Public Event PropertyChanged As PropertyChangedEventHandler Implements INotifyPropertyChanged.PropertyChanged
    Private Sub RaisePropertyChanged(propertyName As String)
        ' The event is raised on every set, even when the new value equals the old one. When
        ' nothing is subscribed, as on a freshly deserialized instance, RaiseEvent does nothing.
        RaiseEvent PropertyChanged(Me, New PropertyChangedEventArgs(propertyName))
    End Sub
    Public Sub Save(fileName As String) 'Sauvegarde des paramètres dans un fichier XML

        ' StreamWriter overwrites any existing file at this path.
        Dim fichierXML As New StreamWriter(fileName)
        ' Me.GetType serializes the runtime type of the instance, while load always deserializes
        ' as Information.
        Dim serialiseur = New XmlSerializer(Me.GetType)
        serialiseur.Serialize(fichierXML, Me)
        fichierXML.Close()
    End Sub

    ''' <summary>
    ''' Any failure here propagates to the caller, such as a missing file or XML whose root does not
    ''' match Information. No default instance is returned in that case.
    ''' </summary>
    Shared Function load(filename As String) As Information
        'charge les parametres depuis le fichier XML
        Using fichierXML As New StreamReader(filename)
            Dim serialiseur = New XmlSerializer(GetType(Information))
            ' Returning inside Using still disposes the reader before the value reaches the
            ' caller.
            Return DirectCast(serialiseur.Deserialize(fichierXML), Information)
        End Using
    End Function

    ''' <summary>
    ''' XmlSerializer writes enum values by member name, so renaming Normal or Elevee would stop
    ''' older saved files from loading.
    ''' </summary>
    Enum Zoom
        Normal
        Elevee
    End Enum
End Class
