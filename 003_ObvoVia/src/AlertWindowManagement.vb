''' <summary>
''' Contains procedures for displaying a pop-up window when Alert Messages are identified.
''' </summary>
Public Class AlertWindowManagement

    ''' <summary>
    ''' Window which displays Alerts/Actions.
    ''' </summary>
    Shared _alertWindow As WPFAlertScreen

    ''' <summary>
    ''' Call to get/set Alert Window.
    ''' </summary>
    Private Shared Property AlertWindowWPF() As WPFAlertScreen
        Get
            ' Creates the window on first use and again after CleanUp clears the field, so every
            ' reader of this property gets a window.
            If _alertWindow Is Nothing Then
                _alertWindow = New WPFAlertScreen()
            End If
            Return _alertWindow
        End Get
        Set(ByVal value As WPFAlertScreen)
            _alertWindow = value
        End Set
    End Property

    ''' <summary>
    ''' View current alert window.
    ''' </summary>
    Protected Friend Shared Sub checkAlertWindow()
        ' A window that is not loaded, for example one never shown or already closed, is replaced
        ' because a closed WPF window cannot be shown again. A loaded window is reused and both of
        ' its lists are emptied so a refresh does not duplicate items.
        If AlertWindowWPF Is Nothing OrElse AlertWindowWPF.IsLoaded = False Then
            AlertWindowWPF = New WPFAlertScreen()
        Else
            AlertWindowWPF.AlertItems.Clear()
            AlertWindowWPF.ActionItems.Clear()
        End If

        Try
            ' The XPath takes PNRName from the area entry whose ActiveInd is 'Y', and Split keeps
            ' only the text before the first slash, so "SMITH/JOHN" becomes "SMITH". If no node
            ' matches, SelectSingleNode gives Nothing, reading InnerText throws, and the Catch
            ' titles the window with "Name: None".
            Dim pnrNameString As String = BookingFile.PNRInXML.SelectSingleNode("//SessionInfo/AreaInfoResp/AAAAreaAry/AAAAreaInfo[ActiveInd = 'Y']/PNRName").InnerText
            AlertWindowWPF.Title = String.Format("PNR Watcher  Area: {0}  Name: {1}", Globals.CurrentAAA, pnrNameString.Split("/"c)(0))
        Catch ex As Exception
            AlertWindowWPF.Title = String.Format("PNR Watcher  Area: {0}  Name: None", Globals.CurrentAAA)
        End Try
        AlertWindowWPF.DBLocation = Globals.DBLocationForDisplay

        AlertWindowWPF.tbLastRefresh.Text = Date.Now.ToString("ddMMM HH:mm:ss")
    End Sub

    ''' <summary>
    ''' Add item to Alert Window list of Alerts.
    ''' </summary>
    Protected Friend Shared Sub AddToAlerts(ByVal item As AlertActionItem)
        AlertWindowWPF.AlertItems.Add(item)
    End Sub

    ''' <summary>
    ''' Add item to Action Window list of Actions.
    ''' </summary>
    Protected Friend Shared Sub AddToActions(ByVal item As AlertActionItem)
        AlertWindowWPF.ActionItems.Add(item)
    End Sub

    ''' <summary>
    ''' Display alerts and display Alert Window.
    ''' </summary>
    Protected Friend Shared Sub displayAlert(ByVal allAlertAndActions As List(Of AlertActionItem))
        Try
            ' Must run before any items are added, because it supplies either a fresh window or
            ' one whose lists have just been cleared.
            checkAlertWindow()

            ' Adding the "1", "2" and "3" buckets in that order is what ranks the list by
            ' priority. An item whose Priority or TableType is not exactly one of these strings is
            ' never shown.
            Dim sortedAlerts As List(Of AlertActionItem) = allAlertAndActions.Where(Function(item As AlertActionItem) item.Priority = "1" And item.TableType = "Alert").ToList
            Dim sortedAlerts2 As List(Of AlertActionItem) = allAlertAndActions.Where(Function(item As AlertActionItem) item.Priority = "2" And item.TableType = "Alert").ToList
            Dim sortedAlerts3 As List(Of AlertActionItem) = allAlertAndActions.Where(Function(item As AlertActionItem) item.Priority = "3" And item.TableType = "Alert").ToList

            sortedAlerts.ForEach(AddressOf AddToAlerts)
            sortedAlerts2.ForEach(AddressOf AddToAlerts)
            sortedAlerts3.ForEach(AddressOf AddToAlerts)

            Dim sortedActions As List(Of AlertActionItem) = allAlertAndActions.Where(Function(item As AlertActionItem) item.Priority = "1" And item.TableType = "Action").ToList
            Dim sortedActions2 As List(Of AlertActionItem) = allAlertAndActions.Where(Function(item As AlertActionItem) item.Priority = "2" And item.TableType = "Action").ToList
            Dim sortedActions3 As List(Of AlertActionItem) = allAlertAndActions.Where(Function(item As AlertActionItem) item.Priority = "3" And item.TableType = "Action").ToList

            sortedActions.ForEach(AddressOf AddToActions)
            sortedActions2.ForEach(AddressOf AddToActions)
            sortedActions3.ForEach(AddressOf AddToActions)

            ' Stamped again after the lists are filled, so the time reflects when the items were
            ' actually displayed.
            AlertWindowWPF.tbLastRefresh.Text = Date.Now.ToString("ddMMM HH:mm:ss")
            AlertWindowWPF.Show()

        Catch ex As Exception
            ' Any failure here, including a Nothing list, is reported only by this message box and
            ' is not rethrown to the caller.
            MessageBox.Show("An issue has occured when trying to load the Alert Window", "Alert Window", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub

    ''' <summary>
    ''' Close and remove alert window from memory.
    ''' </summary>
    Protected Friend Shared Sub CleanUp()
        ' Reading the property creates a window if the field was empty, so Close always runs.
        ' Clearing the field afterwards makes the next access build a new window.
        If AlertWindowWPF IsNot Nothing Then
            AlertWindowWPF.Close()
        End If
        AlertWindowWPF = Nothing
    End Sub
End Class
