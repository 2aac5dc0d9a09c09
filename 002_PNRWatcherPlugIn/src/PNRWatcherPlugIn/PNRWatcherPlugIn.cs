/*
 * Records the connection name of the active terminal in a text file in the user's Personal folder,
 * and deletes that file on request. It also exposes shortcuts to the current terminal connection
 * and to its active area's sign-on identifier and name. SetConnectionName writes only when the
 * name differs from the one it last wrote.
 */
using System;
using System.Windows;
using Travelport.Smartpoint.Helpers;
using Travelport.Smartpoint.Common;
using System.IO;
using Travelport.TravelData.Factory;
using Travelport.Smartpoint.Helpers.UI;

namespace PNRWatcherPlugIn
{
    public class ConnectionDetails
    {
        /// <summary>
        /// Holds the last name written. It starts empty, so the first call writes any non-empty
        /// name.
        /// </summary>
        private static string _currentConnectionName = string.Empty;

        public static void SetConnectionName()
        {
            // The "as" cast yields null when the factory is not a GalileoDesktopFactory, and then
            // the method does nothing.
            var galileoFactory = UIHelper.Instance.CurrentTEControl.Connection.CommunicationFactory as GalileoDesktopFactory;
            if (galileoFactory != null)
            {
                var connection = galileoFactory.ConnectionName;
                if (connection != _currentConnectionName)
                {
                    try
                    {
                        // The cache is set before the write. If the write throws, the error is
                        // shown once and the same name is not written again until the name
                        // changes.
                        _currentConnectionName = connection;
                        File.WriteAllText(FILENAME, connection);
                    }
                    catch (Exception ex)
                    {
                        MessageBox.Show(ex.Message, "CurrentConnectionName Error", MessageBoxButton.OK, MessageBoxImage.Error);
                    }
                }
            }
        }

        /// <summary>
        /// This path is fixed for the process. It is built from the Personal folder and a constant
        /// file name.
        /// </summary>
        private static readonly string FILENAME = Environment.GetFolderPath(Environment.SpecialFolder.Personal) + @"\PelvirioCurrentConnectionName.txt";
     

        public static void RemoveFile()
        {
            // Deleting only an existing file lets this run at startup and at window close even
            // when no file was written.
            if (File.Exists(FILENAME))
            {

                File.Delete(FILENAME);


            }
        }
    }

    public class SPHelper
    {

        public static Connection SPConnection
        {
            get { return UIHelper.Instance.CurrentTEControl.Connection; }
        }
        public static string CurrentSON
        {
            get { return SPConnection.HostUserSettings.CurrentSession.ActiveArea.SignOnIdentifier; }
        }
        public static string CurrentAAA
        {
            get { return SPConnection.HostUserSettings.CurrentSession.ActiveArea.Name; }
        }
    }
}
