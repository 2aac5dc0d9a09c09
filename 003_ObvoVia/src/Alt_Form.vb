Public Class Alt_Form
    ''' <summary>
    ''' Restores the window layout saved on close. Any exception is swallowed, so the form keeps its
    ''' designer layout and minimum size from the failing step onward.
    ''' </summary>
    Private Sub Alt_Form_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try

            PelvirioSettings.Initialise()

            Me.Location = New Point(PelvirioSettings.WindowX, PelvirioSettings.WindowY)
            Dim H As Integer = PelvirioSettings.ScreenHeight
            Dim W As Integer = PelvirioSettings.ScreenWidth
            Dim S As Integer = PelvirioSettings.SplitWidth
            Dim X As Integer = PelvirioSettings.SplitHeight

            Dim minW As Integer = PelvirioSettings.MinWidth
            Dim MinH As Integer = PelvirioSettings.MinHeight

            ' Zero or negative stored values keep the designer size, so a saved size applies only
            ' when both height and width are positive.
            If (H > 0) And (W > 0) Then
                Me.Height = H
                Me.Width = W
            End If

            ' Only the stored height gates this. The actions box is docked to the bottom, so its
            ' height decides where the splitter sits.
            If (X > 0) Then
                gb_actions.Size = New Point(S, X)
            End If

            Me.MinimumSize = New Size(minW, MinH)

        Catch ex As Exception

        End Try
    End Sub

    Private Sub btn_altForm_Click(sender As Object, e As EventArgs) Handles btn_altForm.Click
        Me.Close()


    End Sub

    Private Sub Alt_Form_KeyDown(sender As Object, e As KeyEventArgs) Handles Me.KeyDown
        ' Alt+C reaches the form even when a child control has focus, because KeyPreview is on.
        If (e.KeyCode = Keys.C And e.Alt) Then
            Me.Close()
        End If

    End Sub

    ''' <summary>
    ''' Unlike on load, save errors are shown to the user rather than swallowed.
    ''' </summary>
    Private Sub Alt_Form_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        Try


            PelvirioSettings.WindowX = Me.Location.X.ToString
            PelvirioSettings.WindowY = Me.Location.Y.ToString
            PelvirioSettings.ScreenHeight = Me.Size.Height.ToString
            PelvirioSettings.ScreenWidth = Me.Size.Width.ToString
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
