' Exposes the PNR watcher to COM callers through members that forward to shared modules such as
' Globals, TriggerManagement, RulesManagement and MainProcessing, so every instance shares the
' cancel and trigger-found flags. A caller builds the object, which loads the triggers, checks a
' command with isTrigger, then invokes processing and reads cancelTransmit. A sign-on or emulation
' change reloads the triggers and drops the cached rules, and Close tears down the shared modules.
Imports System.Threading
Imports System.Windows.Forms
Imports System.ComponentModel
Imports System.Runtime.InteropServices

<ComClass(BFRetrievedActions.ClassId, BFRetrievedActions.InterfaceId, BFRetrievedActions.EventsId)> _
Public Class BFRetrievedActions

#Region "GUIDs"
    ' These GUIDs provide the COM identity for this class 
    ' and its COM interfaces. If you change them, existing 
    ' clients will no longer be able to access the class.
    Public Const ClassId As String = "AA995A5B-A943-4259-8AE9-242B5B07079A"
    Public Const InterfaceId As String = "E406213A-07CA-4DAD-B56E-12FF91A8AD88"
    Public Const EventsId As String = "BB07BA8A-FFC2-40DF-8EC5-DA6F341CE932"
#End Region

    ' A creatable COM class must have a Public Sub New() 
    ' with no parameters, otherwise, the class will not be 
    ' registered in the COM registry and cannot be created 
    ' via CreateObject. 

    Public ReadOnly Property cancelTransmit As Boolean
        Get
            Return Globals.InternalCancelTransmit
        End Get
    End Property

    Public Property ProcessingPNRWatcher As Boolean
        Get
            Return Globals.ProcessingPNRWatcher
        End Get
        Set(value As Boolean)
            Globals.ProcessingPNRWatcher = value
        End Set
    End Property

    Public Sub SetSmartPointModeOn(ByVal AAA As String)
        Globals.InSmartpointMode = True
        Globals.CurrentAAA = AAA

    End Sub
    Public Function isTrigger(ByVal command As String) As Boolean

        isTrigger = TriggerManagement.IsTrigger(command)

    End Function
#Region "Trigger Test Harness"
    Public Sub showTriggers()
        MessageBox.Show(TriggerManagement.GetTriggerList(), "PNR Watcher Triggers", MessageBoxButtons.OK, MessageBoxIcon.Information)
    End Sub
#End Region

    Public ReadOnly Property TriggerFound As Boolean
        Get
            Return TriggerManagement.intTriggerFound
        End Get
    End Property


    ''' <summary>
    ''' Returns at once, because the reload runs on a separate thread that is never joined, so
    ''' callers cannot tell when the triggers are ready again.
    ''' </summary>
    Public Sub HandleSONOrEmulation()
        Dim threadRules As New Thread(AddressOf _handleSONOrEmulationThreaded)
        threadRules.Start()

    End Sub

    Private Sub _handleSONOrEmulationThreaded()
        Thread.Sleep(100)
        'wait a moment - let PNRBF work in Sub Handle Trigger before to clean up
        TriggerManagement.setUpTriggers(True, String.Empty)

        ' Clearing the rule cache and both flags after the reload means the next invocation
        ' carries nothing over from the previous session.
        RulesManagement.CachedRules = Nothing
        resetAuthentication()
    End Sub

    ''' <summary>
    ''' Runs synchronously, unlike HandleSONOrEmulation, and also blanks the database connection
    ''' path.
    ''' </summary>
    Public Sub HandleSONOrEmulationSmartpoint(ByVal SON As String, ByVal AAA As String)
        Globals.CurrentAAA = AAA
        TriggerManagement.setUpTriggersSmartPoint(SON)

        RulesManagement.CachedRules = Nothing
        DatabaseHandler.dbFunctions.ConnectionPath = String.Empty
        resetAuthentication()
    End Sub

    Public Sub resetAuthentication()
        Globals.InternalCancelTransmit = False
        TriggerManagement.intTriggerFound = False
    End Sub

    Public Sub clearMatchedStatementsDoc(Optional ByVal ClearAlertBox As Boolean = True)
        StatementsManagement.clearMatchedStatementsDoc(ClearAlertBox)
    End Sub

    Public Sub clearScreenSettingsFile()
        AlertWindowManagement.CleanUp()
        PelvirioSettings.CreateNewSettingsFile()
    End Sub

    ''' <summary>
    ''' Runs the same processing as invokePNRWatcherFromSmartpoint, but the returned list is
    ''' discarded.
    ''' </summary>
    Public Sub invokePNRWatcher()
        Call MainProcessing.ProcessActions(MainProcessing.Invoke(String.Empty))
    End Sub

    Public Function invokePNRWatcherFromSmartpoint() As List(Of String)
        Return MainProcessing.ProcessActions(MainProcessing.Invoke(String.Empty))
    End Function

    Public Function invokePNRWatcherFromAPI(trigger As String, externalBookingFile As String) As ActionResults
        Globals.CurrentAAA = "A"
        Globals.InAPIMode = True
        ' Only a recognised trigger runs the main processing, and the shared cancel flag is then
        ' copied onto the results so an API caller sees it without a second call.
        If isTrigger(trigger) Then
            Dim results As ActionResults
            results = MainProcessing.Invoke(externalBookingFile)
            results.CancelTransmit = cancelTransmit
            Return results
        Else
            ' An unrecognised trigger gives an empty result, which carries one exception item when
            ' a database communication error has been flagged.
            Dim empty = New ActionResults()
            If Globals.DataBaseCommsError Then
                empty.ExceptionArray.Add(New AlertActionItem With {.TableType = "Exception",
                                                                      .Arguments = "DATABASE COMMS ISSUE - UNABLE TO COMMUNICATE WITH PNRWATCHER"})

            End If
            Return empty
        End If
    End Function


    Public Sub New()
        TriggerManagement.setUpTriggers(True, String.Empty)
    End Sub

    ''' <summary>
    ''' API mode is stored before the triggers are set up, so it is already in place when they load
    ''' with the external booking file.
    ''' </summary>
    Sub New(ByVal externalBookingFile As String, Optional ByVal ActivateAPIMode As Boolean = False)
        Globals.InAPIMode = ActivateAPIMode
        TriggerManagement.setUpTriggers(True, externalBookingFile)


    End Sub

    Sub Close()
        Globals.CleanUp()
        RulesTimer.CleanUp()
        StatementsManagement.CleanUp()
        TriggerManagement.CleanUp()
        RulesManagement.CleanUp()
        ' Forces a garbage collection once the shared modules have been cleaned up.
        GC.Collect()
    End Sub

End Class
