' Shows two lists of alert and action items in a window that remembers where it was and how big it
' was. The constructor reads the window position, size, minimum size and the height of the split
' row from PelvirioSettings, and Window_Closing writes them back. Window_Loaded binds both
' collections to their list views and puts the version and database location in the close button's
' tooltip. It turns that button red when Globals reports a newer version.
Imports System.Windows.Media
Imports System.Windows
Imports System.ComponentModel
Imports DataTable = System.Data.DataTable
Imports System.Collections.ObjectModel

Public Class WPFAlertScreen
    Property DBLocation As String
    ''' <summary>
    ''' Both lists are observable and bound by reference, so items added after loading show up
    ''' without rebinding.
    ''' </summary>
    Property AlertItems As New ObservableCollection(Of AlertActionItem)
    Property ActionItems As New ObservableCollection(Of AlertActionItem)
    Private Sub Button_Click(ByVal sender As Object, ByVal e As RoutedEventArgs)
        Close()
    End Sub

    Private Sub Window_KeyDown(sender As Object, e As Input.KeyEventArgs)
        ' Modifiers must equal Alt exactly, so Ctrl+Alt+C or Shift+Alt+C does not close the
        ' window. With Alt held the key comes as SystemKey.
        If e.SystemKey = Input.Key.C And Input.Keyboard.Modifiers = Input.ModifierKeys.Alt Then Close()
    End Sub

    Public Sub New()

        ' This call is required by the designer.
        InitializeComponent()
        ' This must run before any PelvirioSettings property below is read.
        PelvirioSettings.Initialise()
        Try
            Dim savedHeight As Integer = PelvirioSettings.ScreenHeight
            Dim savedWidth As Integer = PelvirioSettings.ScreenWidth
            Dim savedSplitHeight As Integer = PelvirioSettings.SplitHeight
            Dim savedMinWidth As Integer = PelvirioSettings.MinWidth
            Dim savedMinHeight As Integer = PelvirioSettings.MinHeight
            Me.Left = PelvirioSettings.WindowX
            Me.Top = PelvirioSettings.WindowY
            Me.MinHeight = savedMinHeight
            Me.MinWidth = savedMinWidth
            ' The saved size is applied only if both values are positive, so a height of 600 with
            ' a width of 0 keeps the designer's size.
            If savedHeight > 0 And savedWidth > 0 Then
                Me.Height = savedHeight
                Me.Width = savedWidth
            End If
            ' A split height of 0 keeps the XAML default for the actions row.
            If savedSplitHeight > 0 Then
                actionsRow.Height = New GridLength(savedSplitHeight, GridUnitType.Pixel)
            End If
        Catch ex As Exception

        End Try


        ' Add any initialization after the InitializeComponent() call.

    End Sub
    Private Sub Window_Closing(sender As Object, e As ComponentModel.CancelEventArgs)
        Try
            PelvirioSettings.WindowX = CInt(Left)
            PelvirioSettings.WindowY = CInt(Top)
            PelvirioSettings.MinHeight = CInt(MinHeight)
            PelvirioSettings.MinWidth = CInt(MinWidth)
            PelvirioSettings.ScreenHeight = CInt(Height)
            PelvirioSettings.ScreenWidth = CInt(Width)
            ' ActualHeight is the rendered pixel height, which matches the Pixel unit used when
            ' restoring.
            PelvirioSettings.SplitHeight = CInt(actionsRow.ActualHeight)
            PelvirioSettings.Save()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub Window_Loaded(sender As Object, e As RoutedEventArgs)
        btnClose.ToolTip = $"v{Globals.Version}{Environment.NewLine}{DBLocation}"
        If Not String.IsNullOrEmpty(Globals.LatestVersion) Then
            ' Version compares numeric parts, so 1.10 counts as newer than 1.9.
            Dim ver1 As New Version(Globals.Version), ver2 As New System.Version(Globals.LatestVersion)
            If (ver1 < ver2) Then
                btnClose.ToolTip = $"v{Globals.Version} (New Version Available: v{Globals.LatestVersion}){Environment.NewLine}{DBLocation}"
                btnClose.Foreground = Brushes.Red
            End If
        End If
        ActionListView.ItemsSource = ActionItems
        AlertListView.ItemsSource = AlertItems
    End Sub
End Class
