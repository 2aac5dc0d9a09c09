// Stand-in for the terminal host's core events and commands (Travelport.Smartpoint.Helpers.Core).
// There is no host here: the host side (an example, a test) raises the events through the Raise
// methods, and a command sent to the host is written to the console.
using System;
using Travelport.Smartpoint.CommonLibrary.Interfaces;
using Travelport.Smartpoint.Helpers.UI;

namespace Travelport.Smartpoint.Helpers.Core
{
    public class CoreHelper
    {
        public static CoreHelper Instance { get; } = new CoreHelper();

        public event EventHandler<CoreHelperEventArgs> OnSmartpointReady;
        public event EventHandler<CoreHelperEventArgs> OnUserSignedOn;
        public event EventHandler<CoreHelperEventArgs> OnUserEmulated;
        public event EventHandler<CoreHelperEventArgs> OnWorkareaChanged;
        public event EventHandler<CoreHelperEventArgs> OnReceiveResponseInTE;

        public TerminalCommunication TerminalCommunication { get; } = new TerminalCommunication();

        public void SendHostCommand(string command, TEControl control, bool option)
        {
            Console.WriteLine("[host] sent: {0}", command);
        }

        public void RaiseSmartpointReady()
        {
            OnSmartpointReady?.Invoke(this, new CoreHelperEventArgs());
        }

        public void RaiseUserSignedOn()
        {
            OnUserSignedOn?.Invoke(this, new CoreHelperEventArgs());
        }

        public void RaiseUserEmulated()
        {
            OnUserEmulated?.Invoke(this, new CoreHelperEventArgs());
        }

        public void RaiseWorkareaChanged()
        {
            OnWorkareaChanged?.Invoke(this, new CoreHelperEventArgs());
        }

        public void RaiseReceiveResponseInTE()
        {
            OnReceiveResponseInTE?.Invoke(this, new CoreHelperEventArgs());
        }
    }

    public class CoreHelperEventArgs : EventArgs
    {
        public bool Handled { get; set; }
    }

    public class TerminalCommunication
    {
        public event EventHandler<TerminalEventArgs> OnTerminalPreSend;

        /// <summary>
        /// Gives the entry to the plug-ins before it would be sent; they may change args.TerminalEntry
        /// and set args.Handled.
        /// </summary>
        public void RaiseTerminalPreSend(TerminalEventArgs args)
        {
            OnTerminalPreSend?.Invoke(this, args);
        }
    }
}
