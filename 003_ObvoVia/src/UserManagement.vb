Imports Pelvirio.ApplicationFramework.Shared
Imports DatabaseHandler
Public Class UserManagement

    ''' <summary>
    ''' Sets CurrentUser to signOn only if the sign-on is in the Users table for the current PCC; an
    ''' unknown sign-on clears it. Does nothing without a valid PCC or when the sign-on is
    ''' unchanged. Leaves CurrentUser as it was if the database cannot be reached.
    ''' </summary>
    Protected Friend Shared Sub validateUser(ByVal signOn As String)
        Try
            If String.IsNullOrEmpty(CurrentValidPCC) Then
                Exit Sub
            End If

            'must clear down user tables both here and thereafter
            'save the current customer name against the current customer so if it has changed the next function can check it.
            If Not CurrentUser = signOn Then 'current customer has changed so 

                Dim sqlForUser As String = String.Format("Select * from Users WHERE Users.SON='{0}';", Replace(signOn, "'", "''"))
                Using ds As DataSet = New dbFunctions(CurrentValidPCC).getDataFromDB(sqlForUser, "Users", Nothing, InAPIMode)
                    If ds Is Nothing Then

                        DataBaseCommsError = True


                    Else
                        If ds.Tables("Users").Rows.Count = 0 Then

                            If Not InAPIMode Then
                                MessageBox.Show(String.Format("You are not registered on the PNR Watcher system.{0}Sign-On : {1} is not configured{0}Please speak to your administrator", Environment.NewLine, signOn), "Pelvirio PNR Watcher", MessageBoxButtons.OK, MessageBoxIcon.Error)
                            End If
                            CurrentUser = String.Empty
                        Else
                            CurrentUser = signOn
                        End If

                    End If
                End Using
            End If
        Catch ex As Exception


        End Try
    End Sub

End Class
