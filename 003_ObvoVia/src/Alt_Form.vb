''' <summary>
''' Restores this window's position, size, group box size and minimum size from the settings store
''' when the form loads. It writes the same values back and saves them when the form closes, so each
''' session reopens where the last one ended. The button and Alt+C both close the form, which raises
''' the Closing handler that saves the layout.
''' </summary>
Public Class Alt_Form
    Private Sub Alt_Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            ' This must run before any setting is read, since every value below comes from the
            ' store it prepares.
            PelvirioSettings.Initialise()

            Me.Location = New Point(PelvirioSettings.WindowX, PelvirioSettings.WindowY)
            Dim savedHeight As Integer = PelvirioSettings.ScreenHeight
            Dim savedWidth As Integer = PelvirioSettings.ScreenWidth
            Dim savedSplitWidth As Integer = PelvirioSettings.SplitWidth
            Dim savedSplitHeight As Integer = PelvirioSettings.SplitHeight

            Dim savedMinWidth As Integer = PelvirioSettings.MinWidth
            Dim savedMinHeight As Integer = PelvirioSettings.MinHeight

            ' A stored size of zero or less means no size was saved, so the designer size is kept;
            ' for example, 0 by 600 leaves the form unchanged.
            If (savedHeight > 0) And (savedWidth > 0) Then
                Me.Height = savedHeight
                Me.Width = savedWidth
            End If

            If (savedSplitHeight > 0) Then
                gb_actions.Size = New Size(savedSplitWidth, savedSplitHeight)
            End If

            ' The saved minimum is applied without any check, so a stored 0 by 0 leaves the form
            ' with no minimum size.
            Me.MinimumSize = New Size(savedMinWidth, savedMinHeight)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btn_altForm_Click(sender As Object, e As EventArgs) Handles btn_altForm.Click
        Me.Close()


    End Sub

    Private Sub Alt_Form_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        If (e.KeyCode = Keys.C And e.Alt) Then
            Me.Close()
        End If

    End Sub

    Private Sub Alt_Form_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try


            PelvirioSettings.WindowX = Me.Location.X
            PelvirioSettings.WindowY = Me.Location.Y
            PelvirioSettings.ScreenHeight = Me.Size.Height
            PelvirioSettings.ScreenWidth = Me.Size.Width
            PelvirioSettings.SplitWidth = gb_actions.Size.Width
            PelvirioSettings.SplitHeight = gb_actions.Size.Height
            PelvirioSettings.MinWidth = Me.MinimumSize.Width
            PelvirioSettings.MinHeight = Me.MinimumSize.Height
            PelvirioSettings.Save()

        Catch ex As Exception
            MessageBox.Show("An error occurred saving Alert Box settings," & vbLf & "the error was:" & vbLf & ex.Message, "Error Saving, notify Pelvirio Solutions", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
End Class
