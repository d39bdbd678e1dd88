/*
 * Locates the WRDB installation folder and starts its programs. DLLPath supplies the folder, and
 * WRDBIsInstalled checks that it holds WRDB.exe. Both launch methods run that check first and
 * return false, starting nothing, when it fails.
 */
using System;
using System.Linq;
using System.IO;
using System.Runtime.InteropServices;

namespace WRDB.Interfaces
{
    public class clsAccessWRDB
    {
        #region Constants
        /// <summary>
        /// Application name under which the folder setting is read from the Visual Basic registry
        /// settings store.
        /// </summary>
        private const string REGAPP = "WRDB";
        #endregion
        #region IsInstalled

        // Returns the DLL directory
        public static string DLLPath()
        {
            // Under a debugger, a user name containing this marker gets a fixed local build folder
            // instead of the stored setting.
            if ((System.Diagnostics.Debugger.IsAttached && System.Environment.UserName.Contains("DEVUSER")))
            {
                return @"C:\Projects\WRDB 5.0\bin";
            }
            // Reads the "DLL Path" key in section "Defaults", falling back to the default install
            // folder when the key is absent.
            return Microsoft.VisualBasic.Interaction.GetSetting(REGAPP, "Defaults", "DLL Path", @"C:\Program Files\Water Resources Database 5.0");
        }

        // Returns true if the WRDB application is installed, or else false and an error message.
        public static bool WRDBIsInstalled([Optional, DefaultParameterValue("")] ref string ErrorMsg)
        {
            // Both the folder and WRDB.exe inside it must exist; the folder is resolved twice,
            // once per check.
            if ((System.IO.Directory.Exists(DLLPath()) && System.IO.File.Exists(DLLPath() + @"\WRDB.exe")))
            {
                ErrorMsg = "";
                return true;
            }
            ErrorMsg = "Unable to find the necessary WRDB libraries. You must download and install WRDB 5.0 for this program to run properly (it is available at www.waterresources.example). If you have installed the latest version of WRDB 5.0 into a non-default drive or directory, you must run the stand-alone version of WRDB at least once so it can register its location and thus allow this application to find it.";
            return false;
        }
        #endregion

        #region Launching WRDB

        // Returns true if the WRDB standalone application launches OK, or else false
        public static bool LaunchWRDB()
        {
            string ErrorMsg = "";
            if (WRDBIsInstalled(ref ErrorMsg))
            {
                // Shell starts the program and returns without waiting for it to exit.
                Microsoft.VisualBasic.Interaction.Shell((DLLPath() + @"\WRDB.exe"), Microsoft.VisualBasic.AppWinStyle.NormalFocus);
                return true;
            }
            return false;
        }

        // Returns true if the WRDB Graphical Analysis application launches OK, or else false
        public static bool LaunchWRDBGraph()
        {
            string ErrorMsg = "";
            if (WRDBIsInstalled(ref ErrorMsg))
            {
                // The install check only looks for WRDB.exe; WRDBGraph.exe is assumed to sit in
                // the same folder.
                Microsoft.VisualBasic.Interaction.Shell((DLLPath() + @"\WRDBGraph.exe"), Microsoft.VisualBasic.AppWinStyle.NormalFocus);
                return true;
            }
            return false;
        }
        #endregion
    }
}
