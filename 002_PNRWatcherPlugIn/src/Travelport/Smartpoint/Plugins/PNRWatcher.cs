/*
 * Connects a Smartpoint plugin to terminal and session events and routes them to one lazily
 * created BFRetrievedActions instance. Execute clears the connection file and waits for Smartpoint
 * to be ready before making the other subscriptions. Before an entry is sent, a handler consumes
 * control keywords, runs the rule check for trigger entries and sends any commands it returns.
 * After each host response, a handler scans the terminal text and turns the shared
 * ProcessingPNRWatcher flag on or off.
 */
using ObvoVia;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Controls;
using System.Windows.Documents;
using Travelport.Smartpoint.Common;
using Travelport.Smartpoint.CommonLibrary.Interfaces;
using Travelport.Smartpoint.Helpers.AgentAlerts;
using Travelport.Smartpoint.Helpers.Core;
using Travelport.Smartpoint.Helpers.UI;
using System.Windows;

namespace Travelport.Smartpoint.Plugins
{
    [SmartPointPluginAttribute(Developer = "Alex Example", Company = "Contoso Corporation", Description = "PNR Watcher", Version = "3.0.28", Build = "1")]
    public class PNRWatcher : HostPlugin
    {
        private BFRetrievedActions _pelvirio;
        /// <summary>
        /// Every handler goes through this property, so they all share one instance. That instance
        /// is put into Smartpoint mode with the active area name current at first use.
        /// </summary>
        private BFRetrievedActions pelvirio
        {
            get 
            {

                if (_pelvirio == null)
                {
                    _pelvirio = new BFRetrievedActions();
                    _pelvirio.SetSmartPointModeOn(PNRWatcherPlugIn.SPHelper.CurrentAAA);
                }

                return _pelvirio; 
            
            }
        }
       

        /// <summary>
        /// Any connection file left from a previous session is deleted first. The other
        /// subscriptions wait until Smartpoint is ready. The Closing hook goes on the first
        /// Smartpoint window.
        /// </summary>
        public override void Execute()
        {

            PNRWatcherPlugIn.ConnectionDetails.RemoveFile();
            CoreHelper.Instance.OnSmartpointReady += new EventHandler<CoreHelperEventArgs>(Instance_OnSmartpointReady);
            UIHelper.Instance.SmartpointWindows[0].Closing += PNRWatcher_Closing;
        }

        /// <summary>
        /// This runs when that first window closes. It does not cancel the close.
        /// </summary>
        private void PNRWatcher_Closing(object sender, CancelEventArgs e)
        {
                PNRWatcherPlugIn.ConnectionDetails.RemoveFile();
        }

        /// <summary>
        /// The connection name is written once here because no connection change or window
        /// activation may follow.
        /// </summary>
        private void Instance_OnSmartpointReady(object sender, CoreHelperEventArgs e)
        {
            UIHelper.Instance.OnTerminalConnectionChanged += new EventHandler<TerminalConnectionChangedArgs>(Instance_OnTerminalConnectionChanged);
            UIHelper.Instance.OnTerminalWindowActivated += new EventHandler<EventArgs>(Instance_OnTerminalWindowActivated);
            CoreHelper.Instance.OnUserSignedOn += new EventHandler<CoreHelperEventArgs>(Instance_OnUserSignedOn);
            CoreHelper.Instance.OnUserEmulated += new EventHandler<CoreHelperEventArgs>(Instance_OnUserEmulated);
            CoreHelper.Instance.OnWorkareaChanged += new EventHandler<CoreHelperEventArgs>(Instance_OnWorkareaChanged);
            CoreHelper.Instance.TerminalCommunication.OnTerminalPreSend += new EventHandler<TerminalEventArgs>(TerminalCommunication_OnTerminalPreSend);
            CoreHelper.Instance.OnReceiveResponseInTE += new EventHandler<CoreHelperEventArgs>(Instance_OnReceiveResponseInTE);


            PNRWatcherPlugIn.ConnectionDetails.SetConnectionName();
        }

        private void Instance_OnUserSignedOn(object sender, CoreHelperEventArgs e)
        {
            // This passes the sign-on identifier and active area name as they stand when the event
            // fires.
            pelvirio.HandleSONOrEmulationSmartpoint(PNRWatcherPlugIn.SPHelper.CurrentSON, PNRWatcherPlugIn.SPHelper.CurrentAAA);

        }

        private void Instance_OnUserEmulated(object sender, CoreHelperEventArgs e)
        {
            // Emulation is handled the same way as sign-on.
            pelvirio.HandleSONOrEmulationSmartpoint(PNRWatcherPlugIn.SPHelper.CurrentSON, PNRWatcherPlugIn.SPHelper.CurrentAAA);

        }

        private void Instance_OnWorkareaChanged(object sender, CoreHelperEventArgs e)
        {
            // Changing the work area resets authentication and leaves the instance in place.
            pelvirio.resetAuthentication();
        }

        private void Instance_OnTerminalConnectionChanged(object sender, TerminalConnectionChangedArgs e)
        {
            // SetConnectionName skips the file write when the name is unchanged, so frequent
            // events cost little.
            PNRWatcherPlugIn.ConnectionDetails.SetConnectionName();
        }

        private void Instance_OnTerminalWindowActivated(object sender, EventArgs e)
        {
            // Activating a different terminal window can change the current connection, so the
            // name is checked again.
            PNRWatcherPlugIn.ConnectionDetails.SetConnectionName();
        }

        /// <summary>
        /// The checks run in order: reset keyword, SEM/ bypass, I/IR, trigger, then the other
        /// keywords. The first match wins. Each comparison uses ToUpper, so "resetpnrwatcherplugin"
        /// also matches.
        /// </summary>
        private void TerminalCommunication_OnTerminalPreSend(object sender, TerminalEventArgs e)
        {

            // The keyword is blanked, marked handled and cleared from the screen, so it is not
            // left to go out as typed.
            if (e.TerminalEntry.ToUpper() == "RESETPNRWATCHERPLUGIN")
            {
                pelvirio.HandleSONOrEmulationSmartpoint(PNRWatcherPlugIn.SPHelper.CurrentSON, PNRWatcherPlugIn.SPHelper.CurrentAAA);
                e.TerminalEntry = "";
                e.Handled = true;
                UIHelper.Instance.ClearTextAfterActiveSOM(UIHelper.Instance.CurrentTEControl);
                return;
            }
            // Entries starting with SEM/ return before the trigger test, so they never start a
            // rule check.
            if (e.TerminalEntry.ToUpper().StartsWith("SEM/")) {
                return;
            }
            string userInput = e.TerminalEntry;
            // Only the exact entries "I" or "IR" match. "IR " with a trailing space does not. The
            // matched statements are cleared and the entry goes on unchanged.
            if (userInput.ToUpper() == "I" || userInput.ToUpper() == "IR")
            {
                pelvirio.clearMatchedStatementsDoc(true);
                return;
            }
            if (pelvirio.isTrigger(userInput))      /*Check for trigger*/
            {
                // The informational alert is pushed before the rule check runs, so it shows while
                // the check is in progress.
                AgentAlertMessage messageCheckingRules = new AgentAlertMessage();
                messageCheckingRules.Source = "PNR Watcher";
                messageCheckingRules.SummaryMessage = "PNR Watcher Checking Rules";
                messageCheckingRules.ContentType = MessageContentTypeEnum.Text;
                messageCheckingRules.MessageType = MessageTypeEnum.Informational;
                AgentAlertsHelper.Instance.PushMessage(messageCheckingRules, true, true);
                
                List<string> commands = pelvirio.invokePNRWatcherFromSmartpoint();
                // cancelTransmit is read after the invocation sets it. Cancelling blanks only the
                // agent's entry. The returned commands are still sent below.
                if (pelvirio.cancelTransmit)
                {
                    UIHelper.Instance.AddMessageInTerminal("**ENTRY ABORTED**", UIHelper.Instance.CurrentTEControl, true);
                    e.TerminalEntry = "";
                    e.Handled = true;
                }
                // The commands go to the current terminal one by one, in list order.
                foreach (string commandToBeFired in commands)
                {
                    CoreHelper.Instance.SendHostCommand(commandToBeFired, UIHelper.Instance.CurrentTEControl, true);
                }
                UIHelper.Instance.SetFocusToCurrentTEControl();
            }
            else
            {
                // Entries that are not triggers are matched exactly against three keywords. Any
                // other entry passes through untouched. RESETPNRWATCHER calls the overload that
                // takes no arguments, unlike the reset keyword above.
                switch (userInput.ToUpper())
                {
                    case "TRIGPNRWATCHER":
                        pelvirio.showTriggers();
                        e.TerminalEntry = "";
                        e.Handled = true;
                        UIHelper.Instance.ClearTextAfterActiveSOM(UIHelper.Instance.CurrentTEControl);
                        break;
                    case "RESETPNRWATCHER":
                        pelvirio.HandleSONOrEmulation();
                        e.TerminalEntry = "";
                        e.Handled = true;
                        UIHelper.Instance.ClearTextAfterActiveSOM(UIHelper.Instance.CurrentTEControl);
                        break;
                    case "RESETPNRWATCHERSCREEN":
                        pelvirio.clearScreenSettingsFile();
                        e.TerminalEntry = "";
                        e.Handled = true;
                        UIHelper.Instance.ClearTextAfterActiveSOM(UIHelper.Instance.CurrentTEControl);
                        break;
                }

            }
        }

        private void Instance_OnReceiveResponseInTE(object sender, CoreHelperEventArgs e)
        {
            // The whole terminal document is read, so text from earlier responses still on screen
            // can also match below.
            string terminalScreenText = UIHelper.Instance.GetTextFromTerminal(((RichTextBox)UIHelper.Instance.CurrentTEControl.TerminalRTB).Document);

            if (!pelvirio.ProcessingPNRWatcher) /*not processing */
            {
                // The regex matches "OK - " followed by six capital letters or digits, for example
                // "OK - AB12CD". On a match, the statements are cleared and the method returns,
                // which skips the reset checks at the end.
                if (terminalScreenText.Contains("TKP GENERATED") || terminalScreenText.Contains("MIR GENERATED") || terminalScreenText.Contains("ITIN/INVOICE GENERATED") || System.Text.RegularExpressions.Regex.IsMatch(terminalScreenText, @"OK\s\-\s[A-Z0-9]{6}"))
                {
                    pelvirio.clearMatchedStatementsDoc(false);
                    return;
                }

                if (terminalScreenText.Contains("DROPTHRU") || terminalScreenText.Contains("DROP THROUGH"))
                {
                    // Once set, the flag makes later responses skip this block until one of the
                    // end messages below appears.
                    pelvirio.ProcessingPNRWatcher = true;
                }
                if (pelvirio.TriggerFound)
                {
                    // Only when a trigger was found are these error texts cleared from the screen
                    // and the response marked handled.
                    if (terminalScreenText.Contains("CHECK ACTION CODE") || terminalScreenText.Contains("CK ACTN CODE") || terminalScreenText.Contains("CHECK FORMAT"))
                    {
                        UIHelper.Instance.ClearTextAfterActiveSOM(UIHelper.Instance.CurrentTEControl);
                        e.Handled = true;
                    }
                }

            }

            /*RESET TO NOT PROCESSINGPNRWATCHER MODE*/
            if  (terminalScreenText.Contains(@"WELCOME TO GALILEO - ")
                || terminalScreenText.Contains(@"PASSIVE BOOKING FILE FOR TICKETING")
                || terminalScreenText.Contains(@"DROP THROUGH FAILED")
                || terminalScreenText.Contains(@"DROP THROUGH NOT AVAILABLE")
                || terminalScreenText.Contains(@"DROP THROUGH TEMPORARILY UNAVAILBLE")
                || terminalScreenText.Contains(@"DROP THROUGH SESSION TIMED OUT")
                )
            {
                // This runs for every response that did not return early, whether or not
                // processing was on. Any one of these messages sets the flag back to false.
                pelvirio.ProcessingPNRWatcher = false;
            }
        }

    }
}
