''' <summary>
''' Decides whether the booking's pseudo city code may use the watcher, caching answers in ValidPCCs
''' and InValidPCCs, and on success sets CurrentValidPCC before loading triggers. The interactive
''' method shows message boxes outside API mode and remembers rejections. The API method never
''' consults InValidPCCs, so a rejected code is checked again on every call.
''' </summary>
Public Class Validation

    Protected Friend Shared Sub validateAuthorisation(ByVal BookingPCC As String)
        ' There are three outcomes. An unseen code goes to the web check, a known valid code is
        ' reused, and a known invalid code leaves CurrentValidPCC as it was.
        If Not ValidPCCs.Contains(BookingPCC) And Not InValidPCCs.Contains(BookingPCC) Then
            Try
                ' A missing node throws and lands in the catch, which clears CurrentValidPCC
                ' without caching the code as invalid.
                Dim owningBurn As String = BookingFile.PNRInXML.SelectSingleNode("//GenPNRInfo/OwningAgncyPCC").InnerText
                Dim threeLetterOwnerPseudoCityCode As String = BookingFile.PNRInXML.SelectSingleNode("//SessionInfo/AreaInfoResp/AAAAreaAry/AAAAreaInfo[ActiveInd='Y']/SONCity").InnerText
                Dim hostSystem As String = BookingFile.PNRInXML.SelectSingleNode("//SessionInfo/AreaInfoResp/Sys").InnerText
                Dim newestVersion As String = ""


                If NavWebServices.CheckAuthorisationMultiPCCWebApi(owningBurn, BookingPCC, threeLetterOwnerPseudoCityCode, "pnrwatcher3", hostSystem, newestVersion) = "Valid" Then
                    ' This is set before setUpTriggers because user validation and trigger loading
                    ' exit when CurrentValidPCC is empty.
                    CurrentValidPCC = BookingPCC
                    ValidPCCs.Add(BookingPCC)
                    LatestVersion = newestVersion
                    TriggerManagement.setUpTriggers(False, String.Empty)


                Else

                    If Not InAPIMode Then
                        MessageBox.Show("PNR Watcher is not authorised for the current Pseudo - Please contact Pelvirio Solutions to have your PCC configured", "Not Authorised", MessageBoxButtons.OK, MessageBoxIcon.Error)
                    End If
                    ' The code is remembered so later calls for it skip the web check and the
                    ' message.
                    InValidPCCs.Add(BookingPCC)
                    CurrentValidPCC = String.Empty
                End If
            Catch ex As Exception
                If Not InAPIMode Then
                    MessageBox.Show("PNR Watcher is unable to authorise due to network issues. PNR Watcher is deactivated for this session. Please try again later.", "Unable to Authorise", MessageBoxButtons.OK, MessageBoxIcon.Error)
                End If
                CurrentValidPCC = String.Empty
            End Try
        Else
            If ValidPCCs.Contains(BookingPCC) Then
                CurrentValidPCC = BookingPCC
                TriggerManagement.setUpTriggers(False, String.Empty)

            End If


        End If
    End Sub

    Protected Friend Shared Sub validateAuthorisationForAPI(ByVal BookingPCC As String, ByVal externalBookingFile As String)
        If Not ValidPCCs.Contains(BookingPCC) Then
            Try
                Dim owningBurn As String = BookingFile.PNRInXML.SelectSingleNode("//GenPNRInfo/OwningAgncyPCC").InnerText
                Dim threeLetterOwnerPseudoCityCode As String = BookingFile.PNRInXML.SelectSingleNode("//SessionInfo/AreaInfoResp/AAAAreaAry/AAAAreaInfo[ActiveInd='Y']/SONCity").InnerText
                Dim hostSystem As String = BookingFile.PNRInXML.SelectSingleNode("//SessionInfo/AreaInfoResp/Sys").InnerText
                Dim newestVersion As String = ""


                ' This is the same check as the interactive path, but a failure only clears
                ' CurrentValidPCC, with no message and no entry in InValidPCCs.
                If NavWebServices.CheckAuthorisationMultiPCCWebApi(owningBurn, BookingPCC, threeLetterOwnerPseudoCityCode, "pnrwatcher3", hostSystem, newestVersion) = "Valid" Then
                    CurrentValidPCC = BookingPCC
                    ValidPCCs.Add(BookingPCC)
                    LatestVersion = newestVersion

                    TriggerManagement.setUpTriggers(False, externalBookingFile)


                Else
                    CurrentValidPCC = String.Empty
                End If
            Catch ex As Exception
                CurrentValidPCC = String.Empty

            End Try
        Else
            CurrentValidPCC = BookingPCC

            ' externalBookingFile is passed on to BookingFile.getPNRForTriggers through
            ' setUpTriggers.
            TriggerManagement.setUpTriggers(False, externalBookingFile)



        End If
    End Sub

End Class
