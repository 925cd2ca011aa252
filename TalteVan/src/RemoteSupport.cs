/*
 * Starts a remote-support executable and reads back the ID and password it shows, so the user can
 * give them to an operator. startTeamViewer kills running processes of the searched name and runs
 * ExternalProcesses\qs.exe from the program folder. It waits for that executable to exit, then
 * polls the foreground window until one belongs to such a process and puts the caller's window
 * back in front. getInfoString walks a given window's UI Automation panes to collect the values,
 * and closeTeamViewr kills the processes again.
 */
using System;
using System.Linq;
using System.Runtime.InteropServices;
using System.Diagnostics;
using System.Windows;
using System.Windows.Automation;
using System.Threading;

namespace TalteVan
{
    public static class RemoteSupport
    {
        [DllImport("user32.dll")]
        public static extern int SetForegroundWindow(IntPtr hwnd);

        [DllImport("user32.dll")]
        static extern IntPtr GetForegroundWindow();

        [DllImport("user32.dll")]
        static extern uint GetWindowThreadProcessId(IntPtr hWnd, out uint processId);

        /// <summary>
        /// Panes are visited in descendant order, and the pane right after one named "Il Tuo ID" or
        /// "Password" is taken as its value. Spaces are removed and each character is followed by a
        /// space, so "123 456" is written as "1 2 3 4 5 6 " plus a newline.
        /// </summary>
        public static string getInfoString(IntPtr hwnd)
        {
            bool take = false;
            string idLabel = "Il Tuo ID";
            string passwordLabel = "Password";

            AutomationElement rootElement = AutomationElement.FromHandle(hwnd);




            var returnString = "Comunicare i seguenti dati all'operatore. E' possibile scorrere le informazioni usando le frecce. \n\n";

            foreach (AutomationElement objAutomationElement in rootElement.FindAll(TreeScope.Descendants, new PropertyCondition(AutomationElement.ControlTypeProperty, ControlType.Pane)))

            {

                if (take)
                {
                    returnString += (objAutomationElement.Current.Name.Replace(" ", "").Aggregate(string.Empty, (string spaced, char ch) => spaced + ch.ToString() + " ")) + "\n"; ;
                    
                    take = false;

                }

                if (objAutomationElement.Current.Name.Equals(passwordLabel)) { take = true; returnString += objAutomationElement.Current.Name + ": "; continue; }
                if (objAutomationElement.Current.Name.Equals(idLabel)) { take = true; returnString += objAutomationElement.Current.Name + ": "; }

            }
            return returnString;
        }

        public static void closeTeamViewr()
        {

            Process.GetProcessesByName("teamviewer").ToList().ForEach(x => x.Kill()); ;
        }

        public static IntPtr startTeamViewer(IntPtr winHandle)
        {
         
            Process.GetProcessesByName("teamviewer").ToList().ForEach(x => x.Kill()); ;

            #region STARTING QUICK SUPPORT


            using (Process p = new Process())
            {
                string exeDir = AppDomain.CurrentDomain.BaseDirectory;
                p.StartInfo.FileName = exeDir + "ExternalProcesses\\qs.exe";
                p.StartInfo.UseShellExecute = false;
                p.Start();
                p.WaitForExit();
            }

            #endregion

            #region Restores SelvaVio Windows

            // Up to 99 checks ten seconds apart, about 16.5 minutes in all; on a match i is set to
            // 0, but the sleep still runs once more before the loop ends.
            int i = 99;

            IntPtr activewindow = IntPtr.Zero;
            while (i > 0)
            {
                uint pid;
                activewindow = GetForegroundWindow();
                GetWindowThreadProcessId(activewindow, out pid);
                // by name: Mono reads a listed process's name only when asked, and throws for one that has ended meanwhile
                if (Process.GetProcessesByName("teamviewer").Where(x => x.Id == pid).ToList().Count > 0)
                {
                    SetForegroundWindow(winHandle);
                    i = 0;
                }

                Thread.Sleep(10000);
                i--;
            }
            #endregion


            // Returns the support window's handle on a match, otherwise whatever window was last
            // in front.
            return activewindow;
        }
    

}
}
