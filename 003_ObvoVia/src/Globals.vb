''' <summary>
''' Holds process-wide shared state: the version strings, the current user, PCC and AAA values, mode
''' and error flags, lists of valid and invalid PCCs, and the last command. The PCC list getters
''' recreate their lists when they find Nothing. Setting LastCommand also rebuilds lastCommandList
''' from it. CleanUp resets the session fields and leaves the version strings, the mode flags,
''' DataBaseCommsError and both PCC lists as they are.
''' </summary>
Public Class Globals
    Public Shared Version As String = "3.0.31"
    Public Shared LatestVersion As String = String.Empty
    Protected Friend Shared CurrentAAA As String = "A"
    Protected Friend Shared InSmartpointMode As Boolean = False
    Protected Friend Shared InAPIMode As Boolean = False
    Protected Friend Shared DataBaseCommsError As Boolean = False
    Private Shared _lastCommand As String
    Private Shared _dBLocationForDisplay As String
    Private Shared _validPCCs As List(Of String) = New List(Of String)
    Private Shared _invalidPCCs As List(Of String) = New List(Of String)
    Protected Friend Shared CurrentValidPCC As String = String.Empty
    Protected Friend Shared CurrentUser As String = String.Empty
    Protected Friend Shared lastCommandList As List(Of String) = New List(Of String)
    Private Shared _processingPNRWatcher As Boolean = False
    Protected Friend Shared _intCancelTransmit As Boolean = False
    ''' <summary>
    ''' The getter replaces a Nothing list with a new empty one, so readers never get Nothing, even
    ''' after the setter stores Nothing.
    ''' </summary>
    Protected Friend Shared Property ValidPCCs As List(Of String)
        Get
            If _validPCCs Is Nothing Then
                _validPCCs = New List(Of String)
            End If
            Return _validPCCs
        End Get
        Set(value As List(Of String))
            _validPCCs = value
        End Set
    End Property
    Protected Friend Shared Property InValidPCCs As List(Of String)
        Get
            If _invalidPCCs Is Nothing Then
                _invalidPCCs = New List(Of String)
            End If
            Return _invalidPCCs
        End Get
        Set(value As List(Of String))
            _invalidPCCs = value
        End Set
    End Property

    Protected Friend Shared Property LastCommand As String
        Get
            Return _lastCommand
        End Get
        Set(value As String)
            _lastCommand = value
            ' Nothing gives an empty list. An empty string gives a list with one empty entry.
            If value Is Nothing Then
                lastCommandList = New List(Of String)
            Else
                ' "|" is treated the same as "+". For example, "A|B+C" becomes ["A", "B", "C"].
                lastCommandList = value.Replace("|", "+").Split("+"c).ToList
            End If

        End Set
    End Property



    Public Shared Property ProcessingPNRWatcher As Boolean
        Get
            Return _processingPNRWatcher
        End Get
        Set(value As Boolean)
            _processingPNRWatcher = value
        End Set
    End Property

    Public Shared Property DBLocationForDisplay As String
        Get
            Return _dBLocationForDisplay
        End Get
        Set(value As String)
            _dBLocationForDisplay = value
        End Set
    End Property

    ''' <summary>
    ''' _intCancelTransmit is also Protected Friend, so this property and direct field access change
    ''' the same flag.
    ''' </summary>
    Public Shared Property InternalCancelTransmit As Boolean
        Get
            Return _intCancelTransmit
        End Get
        Set(value As Boolean)
            _intCancelTransmit = value
        End Set
    End Property

    Protected Friend Shared Sub CleanUp()
        ' CurrentAAA becomes Nothing here, not its starting value "A".
        CurrentAAA = Nothing
        CurrentUser = Nothing
        CurrentValidPCC = Nothing
        ' This goes through the LastCommand setter, so lastCommandList is emptied too.
        LastCommand = Nothing
        ProcessingPNRWatcher = False
        DBLocationForDisplay = Nothing
        InternalCancelTransmit = False
    End Sub

End Class
