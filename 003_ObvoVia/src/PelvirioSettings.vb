' Keeps window size, position, splitter and minimum-size values in one shared XmlDocument that is
' loaded from, or created at, a fixed path in the user's Documents folder. Initialise assigns the
' document and then either loads the file or builds defaults through CreateNewSettingsFile, which
' itself calls Save. Each property reads or writes the text of the first element with its name
' anywhere in the document, so setters change memory only until Save is called. MinWidth and
' MinHeight also cache their value in a shared field and add a missing element on first read.
Imports System.Xml
Imports System.Text
Imports System.IO

''' <summary>
''' Window layout settings kept as XML under Pelvirio in the user's Documents folder. The properties
''' read the loaded document directly, so Initialise must run first.
''' </summary>
Public Class PelvirioSettings

    ''' <summary>
    ''' Resolves to Documents\Pelvirio\PNRWatcherSettings.xml. CreateNewSettingsFile builds the same
    ''' folder path separately, so the two must be changed together.
    ''' </summary>
    Private Shared settingsFileLocation As String = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "Pelvirio", "PNRWatcherSettings.xml")
    Public Shared settingsFile As XmlDocument

    Public Shared Sub Initialise()
        Try
            ' This is assigned before the branch because CreateNewSettingsFile loads its XML into
            ' this same object.
            settingsFile = New XmlDocument
            If File.Exists(settingsFileLocation) Then
                settingsFile.Load(settingsFileLocation)
            Else
                CreateNewSettingsFile()
            End If
        Catch ex As Exception
            ' This is reached when loading fails, for example on a malformed file, and the file is
            ' then deleted and defaults are rebuilt. If the file did not exist, the failure came
            ' from creating defaults, and nothing more is tried.
            If File.Exists(settingsFileLocation) Then
                File.Delete(settingsFileLocation)
                CreateNewSettingsFile()
            End If

        End Try
    End Sub

    Public Shared Sub Save()
        Try
            ' Any write error is swallowed, so edits stay only in memory and the caller gets no
            ' sign of it.
            settingsFile.Save(settingsFileLocation)
        Catch ex As Exception

        End Try
    End Sub

    Public Shared Property ScreenHeight() As Integer
        Get
            ' The text is converted implicitly to Integer, so a missing element or non-numeric
            ' text throws here. The other plain properties behave the same way.
            Return settingsFile.SelectSingleNode("//ScreenHeight").InnerText
        End Get
        Set(ByVal Value As Integer)
            settingsFile.SelectSingleNode("//ScreenHeight").InnerText = Value.ToString
        End Set
    End Property

    Public Shared Property ScreenWidth() As Integer
        Get
            Return settingsFile.SelectSingleNode("//ScreenWidth").InnerText
        End Get
        Set(ByVal Value As Integer)
            settingsFile.SelectSingleNode("//ScreenWidth").InnerText = Value.ToString
        End Set
    End Property

    Public Shared Property SplitHeight() As Integer
        Get
            Return settingsFile.SelectSingleNode("//SplitHeight").InnerText
        End Get
        Set(ByVal Value As Integer)
            settingsFile.SelectSingleNode("//SplitHeight").InnerText = Value.ToString
        End Set
    End Property

    Public Shared Property SplitWidth() As Integer
        Get
            Return settingsFile.SelectSingleNode("//SplitWidth").InnerText
        End Get
        Set(ByVal Value As Integer)
            settingsFile.SelectSingleNode("//SplitWidth").InnerText = Value.ToString
        End Set
    End Property

    Private Shared intMinWidth As Integer
    Public Shared Property MinWidth() As Integer
        Get
            ' Zero means not read yet, so a stored 0 is read from the XML again on every call.
            ' When the element is absent, 350 is appended before reading.
            If intMinWidth = 0 Then
                If settingsFile.SelectNodes("//MinWidth").Count = 0 Then
                    Dim minWidthElement As XmlElement = settingsFile.CreateElement("MinWidth")
                    minWidthElement.InnerText = "350"
                    settingsFile.DocumentElement.AppendChild(minWidthElement)
                End If
                intMinWidth = settingsFile.SelectSingleNode("//MinWidth").InnerText
            End If
            Return intMinWidth
        End Get
        Set(ByVal Value As Integer)
            intMinWidth = Value
            settingsFile.SelectSingleNode("//MinWidth").InnerText = Value.ToString
        End Set
    End Property

    Private Shared intMinHeight As Integer
    Public Shared Property MinHeight() As Integer
        Get
            ' This works the same as MinWidth. A new file stores MinHeight as 0, so this getter
            ' re-reads the node each time rather than using the cache.
            If intMinHeight = 0 Then
                If settingsFile.SelectNodes("//MinHeight").Count = 0 Then
                    Dim minHeightElement As XmlElement = settingsFile.CreateElement("MinHeight")
                    minHeightElement.InnerText = "350"
                    settingsFile.DocumentElement.AppendChild(minHeightElement)
                End If
                intMinHeight = settingsFile.SelectSingleNode("//MinHeight").InnerText
            End If
            Return intMinHeight
        End Get
        Set(ByVal Value As Integer)
            intMinHeight = Value
            settingsFile.SelectSingleNode("//MinHeight").InnerText = Value.ToString
        End Set
    End Property

    ''' <summary>
    ''' This is stored under the ScreenX element, and WindowY likewise uses ScreenY.
    ''' </summary>
    Public Shared Property WindowX() As Integer
        Get
            Return settingsFile.SelectSingleNode("//ScreenX").InnerText
        End Get
        Set(ByVal Value As Integer)
            settingsFile.SelectSingleNode("//ScreenX").InnerText = Value.ToString
        End Set
    End Property

    Public Shared Property WindowY() As Integer
        Get
            Return settingsFile.SelectSingleNode("//ScreenY").InnerText
        End Get
        Set(ByVal Value As Integer)
            settingsFile.SelectSingleNode("//ScreenY").InnerText = Value.ToString
        End Set
    End Property

    ''' <summary>
    ''' Creates the Pelvirio folder if needed, then loads the defaults and saves them at once.
    ''' Defaults: a 500×500 window at (50,50), split height 150, split width 0, minimum width 350.
    ''' </summary>
    Public Shared Sub CreateNewSettingsFile()
        Dim pelvirioDir As String = System.IO.Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.Personal), "Pelvirio")
        If Not Directory.Exists(pelvirioDir) Then
            Directory.CreateDirectory(pelvirioDir)
        End If
        Dim theXML As New StringBuilder("<PNRWatcherSettings>")
        theXML.Append("<ScreenHeight>500</ScreenHeight>")
        theXML.Append("<ScreenWidth>500</ScreenWidth>")
        theXML.Append("<SplitHeight>150</SplitHeight>")
        theXML.Append("<SplitWidth>0</SplitWidth>")
        theXML.Append("<ScreenX>50</ScreenX>")
        theXML.Append("<ScreenY>50</ScreenY>")
        theXML.Append("<MinWidth>350</MinWidth>")
        theXML.Append("<MinHeight>0</MinHeight>")
        theXML.Append("</PNRWatcherSettings>")
        ' This replaces whatever settingsFile held, and Save then writes it, so settingsFile must
        ' already exist when this is called.
        settingsFile.LoadXml(theXML.ToString)
        Save()

    End Sub
End Class
