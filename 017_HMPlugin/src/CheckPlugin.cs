/*
 * Exposes a check to the PluginMGMT host through the Check_Plugin base type, while all of its
 * state lives in static members of Module1. The constructor resets that shared state and its
 * defaults, including a System.Threading.Timer that is created stopped. The host then drives the
 * check through StartCheck and StopCheck, which call Module1's timer routines, or through CheckNow
 * for a single run. Status, icon and field-list properties read straight from Module1. Parameters
 * come in through ImportParameters and go out through ExportParameters as XML.
 */
using System;
using System.Drawing;
using System.Reflection;
using System.Threading;
using System.Windows.Forms;
using System.Xml;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using PluginMGMT;
namespace HM_Plugin
{
    /// <summary>
    /// Every member reads or writes Module1's static fields, so creating a second CheckPlugin
    /// resets the timer, defaults and flags that the first one also sees.
    /// </summary>
    public class CheckPlugin : Check_Plugin
    {
        // Timers & lastStatus =========================================

        public CheckPlugin()
        {
            // necessario per il proper funzionamento
            // dell'oggetto Timer, creato successivamente

            Module1.CheckTimer = new System.Threading.Timer(new TimerCallback(Module1.TimerFire), null, -1, -1);
            // This is the simple name of the host's entry executable, not of this plugin's
            // assembly.
            Module1.CallerNamespace = Assembly.GetEntryAssembly().GetName().Name;
            Module1.LastTime = DateAndTime.DateAdd(DateInterval.Day, -1.0d, DateAndTime.Now);
            Module1.LastResult = 0;
            Module1._VerboseLogging = false;
            Module1.LoadedParameters = false;

            // Default Values
            Module1.CheckSeconds = 600;
            Module1.CheckEnabled = true;
            Module1.LoggingEnabled = false;

            // With useUserOverride false, Windows regional overrides cannot change this en-US
            // format, so dates format the same way on every machine.
            Module1.myDTFI = new System.Globalization.CultureInfo("en-US", false).DateTimeFormat;
            Module1.Hostname = Environment.MachineName.ToString();
        }

        // interfaccia minima
        public string Name
        {
            get
            {
                return Conversions.ToString(Module1._Name);
            }
            set
            {
                Module1._Name = value;
            }
        }

        public int LastStatus
        {
            get
            {
                return Module1.GetLastStatus();
            }
        }
        public string LastStatusDetails
        {
            get
            {
                return Module1.GetLastStatusDetails();
            }
        }

        public DateTime LastCheckTime
        {
            get
            {
                return Module1.GetLastCheckTime();
            }
        }

        public Image Icon
        {
            get
            {
                return Module1.CheckIcon();
            }
        }

        public string[,] FieldsList
        {
            get
            {
                return Module1.GetFieldsList();
            }
        }

        public bool VerboseLogging
        {
            get
            {
                return Module1._VerboseLogging;
            }
            set
            {
                Module1._VerboseLogging = value;
            }
        }


        // sezione Metodi Pubblici
        public void About()
        {
            frmAbout myForm = new frmAbout();
            myForm.ShowDialog();
        }

        public void Configure()
        {
            FrmConfigure myForm = new FrmConfigure();
            myForm.ShowDialog();
        }

        public int CheckNow()
        {
            // ReadValues runs here only while LoadedParameters is false, so an on-demand check
            // made before any configuration load still reads its values first.
            if (!Module1.LoadedParameters)
                Module1.ReadValues();
            Module1.RunCheck(true);
            // CheckNow returns the int default, 0, on every call, whatever RunCheck does.
            int returnValue = default;
            return returnValue;
        }

        public void StartCheck()
        {
            Module1.GetHostname();
            Module1.TimerStart();
        }

        public void StopCheck()
        {
            Module1.TimerStop();
        }

        public bool ImportParameters(string FileName, bool Simulate = false)
        {
            bool returnBool = Module1.Import(FileName, Simulate);
            // Because both operands are plain bools, & gives the same result as &&. WriteValues
            // runs only for a non-simulated import that returned true. With Simulate true, or a
            // false result, the import result is still returned but nothing is written.
            if (!Simulate & returnBool)
                Module1.WriteValues();
            return returnBool;
        }

        public XmlElement ExportParameters()
        {
            return Module1.Export();
        }
    }
}
