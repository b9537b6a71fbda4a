using System;
using System.Drawing;
using System.Reflection;
using System.Xml;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
namespace HM_Plugin
{
    // State, settings and logic of the SMTP check; CheckPlugin forwards to it. Settings live under
    // HKLM\SOFTWARE\PelveNia\Check\CheckSmtp.
    internal static class Module1
    {
        public static string _Name = "CheckSmtp";
        private static string IconName = "HM_Plugin.Smtp.ico";

        internal static System.Threading.Timer CheckTimer;
        internal static string CallerNamespace;
        internal static DateTime LastTime;
        internal static int LastResult;
        internal static string Hostname;
        internal static bool _VerboseLogging;
        internal static bool LoadedParameters;
        internal static int CheckSeconds;
        internal static bool CheckEnabled;
        internal static bool LoggingEnabled;
        internal static bool NotifyEnabled;
        internal static bool SMSNotifyEnable;
        internal static System.Globalization.DateTimeFormatInfo myDTFI;

        // The server the test mail goes through, its sender and receiver, and the optional login.
        public static string SmtpServer = "mail.domain.com";
        public static string EmailFrom = "sender@domain.com";
        public static string EmailTo = "receiver@domain.com";
        public static bool SMTPAuthenticated = false;
        public static string SMTPAuthUsername = "";
        public static string SMTPAuthPassword = "";

        private static string Key(string Name)
        {
            return @"HKLM\SOFTWARE\PelveNia\Check\" + _Name + @"\" + Name;
        }

        public static Image CheckIcon()
        {
            try
            {
                return new Bitmap(Assembly.GetCallingAssembly().GetManifestResourceStream(IconName));
            }
            catch (Exception ex)
            {
                Log(ex.ToString());
                return null;
            }
        }

        public static int GetLastStatus()
        {
            string Value = null;
            return ReadValue(Key("GetLastStatus"), ref Value) ? Conversions.ToInteger(Value) : 0;
        }

        public static string GetLastStatusDetails()
        {
            string Value = null;
            return ReadValue(Key("GetLastStatusDetails"), ref Value) ? Value : "The result details is null, maybe the check has never been started...";
        }

        public static DateTime GetLastCheckTime()
        {
            string Value = null;
            return ReadValue(Key("GetLastCheckTime"), ref Value) ? DateTime.Parse(Value, myDTFI) : DateTime.Now;
        }

        public static void GetHostname()
        {
            Hostname = Environment.MachineName;
        }

        // Calls a Public Shared method of the host's module CallerNamespace.TypeName.
        private static void CallHost(string TypeName, string MethodName, params object[] Parameters)
        {
            Type HostType = Assembly.GetEntryAssembly().GetType(CallerNamespace + "." + TypeName);
            HostType.GetMethod(MethodName, BindingFlags.Public | BindingFlags.Static).Invoke(null, Parameters);
        }

        public static void Notify(int Result, string MessageString, bool SMSNotify = false)
        {
            try
            {
                CallHost("ProcessNotification", SMSNotify ? "ProcessNotificationEngineSMS" : "ProcessNotificationEngine", Hostname, _Name, Result, LastResult, LastTime, MessageString, false);
            }
            catch (Exception ex)
            {
                Log(ex.ToString());
            }
        }

        public static void Log2DB(int Result, string MessageString)
        {
            try
            {
                // Log only if Result change; the first OK after a failure is logged as 3 (fixed)
                if (Result == 0 && (LastResult == 0 || LastResult == 3))
                    return;
                if (Result == 0)
                    Result = 3;
                string[,] Fields = { { "SmtpServer", "String255", SmtpServer } };
                CallHost("Logging", "Log2DB", Hostname, _Name, Result, MessageString, Fields);
            }
            catch (Exception ex)
            {
                Log(ex.ToString());
            }
        }

        public static void LogRunCheckDateTime(int Result)
        {
            try
            {
                CallHost("Logging", "LogRunCheckDateTime", Hostname, _Name, Result, DateTime.Now.ToString(myDTFI));
            }
            catch (Exception ex)
            {
                Log(ex.ToString());
            }
        }

        public static void Log(string MessageString)
        {
            CallHost("Logging", "TextFileLogging", "[" + _Name + "] " + MessageString);
        }

        public static void TimerStart()
        {
            try
            {
                ReadValues();
                if (CheckEnabled)
                    CheckTimer.Change(CheckSeconds * 1000, CheckSeconds * 1000);
            }
            catch (Exception ex)
            {
                Log(ex.ToString());
            }
        }

        public static void TimerStop()
        {
            CheckTimer.Change(-1, -1);
        }

        public static void TimerFire(object udtObject)
        {
            if (_VerboseLogging)
                Log("Run Check");
            RunCheck();
        }

        public static bool ReadValue(string KeyName, ref string KeyValue)
        {
            try
            {
                object WshShell = Interaction.CreateObject("Wscript.Shell");
                KeyValue = Conversions.ToString(NewLateBinding.LateGet(WshShell, null, "RegRead", new object[] { KeyName }, null, null, null));
                return true;
            }
            catch
            {
                return false;
            }
        }

        public static bool WriteStringValue(string KeyName, object KeyValue)
        {
            try
            {
                object WshShell = Interaction.CreateObject("Wscript.Shell");
                NewLateBinding.LateCall(WshShell, null, "RegWrite", new object[] { KeyName, Conversions.ToString(KeyValue), "REG_SZ" }, null, null, null, true);
                return true;
            }
            catch
            {
                Log("Failed to Write registry value: " + KeyName);
                return false;
            }
        }

        // Text of the element ParameterName under the element _Name, or "**Error**" when missing.
        private static string SearchParameter(XmlDocument Doc, string ParameterName)
        {
            XmlNode Node = Doc.SelectSingleNode("//" + _Name + "/" + ParameterName);
            if (Node != null)
                return Node.InnerText;
            if (_VerboseLogging)
                Log("Error importing parameter:" + ParameterName);
            return "**Error**";
        }

        public static XmlElement CreateAppendElement(XmlNode parentNode, string name, object innerText)
        {
            XmlElement elem = parentNode.OwnerDocument.CreateElement(name);
            elem.InnerText = Conversions.ToString(innerText);
            parentNode.AppendChild(elem);
            return elem;
        }

        private static readonly string[] Parameters = { "CheckSeconds", "CheckEnabled", "LoggingEnabled", "NotifyEnabled", "SMSNotifyEnable", "Hostname", "SmtpServer", "EmailFrom", "EmailTo", "SMTPAuthenticated", "SMTPAuthUsername", "SMTPAuthPassword" };

        private static object GetParameter(string Name)
        {
            switch (Name)
            {
                case "CheckSeconds": return CheckSeconds;
                case "CheckEnabled": return CheckEnabled;
                case "LoggingEnabled": return LoggingEnabled;
                case "NotifyEnabled": return NotifyEnabled;
                case "SMSNotifyEnable": return SMSNotifyEnable;
                case "Hostname": return Hostname;
                case "SmtpServer": return SmtpServer;
                case "EmailFrom": return EmailFrom;
                case "EmailTo": return EmailTo;
                case "SMTPAuthenticated": return SMTPAuthenticated;
                case "SMTPAuthUsername": return SMTPAuthUsername;
                default: return SMTPAuthPassword;
            }
        }

        // Text that does not convert throws, as ReadValue's ByRef conversion does in the VB plug-ins.
        private static void SetParameter(string Name, string Value)
        {
            switch (Name)
            {
                case "CheckSeconds": CheckSeconds = Conversions.ToInteger(Value); break;
                case "CheckEnabled": CheckEnabled = Conversions.ToBoolean(Value); break;
                case "LoggingEnabled": LoggingEnabled = Conversions.ToBoolean(Value); break;
                case "NotifyEnabled": NotifyEnabled = Conversions.ToBoolean(Value); break;
                case "SMSNotifyEnable": SMSNotifyEnable = Conversions.ToBoolean(Value); break;
                case "Hostname": Hostname = Value; break;
                case "SmtpServer": SmtpServer = Value; break;
                case "EmailFrom": EmailFrom = Value; break;
                case "EmailTo": EmailTo = Value; break;
                case "SMTPAuthenticated": SMTPAuthenticated = Conversions.ToBoolean(Value); break;
                case "SMTPAuthUsername": SMTPAuthUsername = Value; break;
                default: SMTPAuthPassword = Value; break;
            }
        }

        // If a parameter doesn't exist, the default value is kept and all are saved in the registry.
        public static void ReadValues()
        {
            try
            {
                bool ReadSucceded = true;
                if (_VerboseLogging)
                    Log("Reading Values");
                CheckSeconds = 60; CheckEnabled = false; LoggingEnabled = false; NotifyEnabled = false; SMSNotifyEnable = false;
                GetHostname();
                foreach (string Name in Parameters)
                {
                    string Value = null;
                    if (ReadValue(Key(Name), ref Value))
                        SetParameter(Name, Value);
                    else
                        ReadSucceded = false;
                }
                if (!ReadSucceded)
                {
                    if (_VerboseLogging)
                        Log("Some parameters weren't readed correctly, I set it to the default values and saved");
                    WriteValues();
                }
                LoadedParameters = true;
            }
            catch (Exception)
            {
            }
        }

        public static void WriteValues()
        {
            try
            {
                if (_VerboseLogging)
                    Log("Writing Values");
                foreach (string Name in Parameters)
                    WriteStringValue(Key(Name), GetParameter(Name));
            }
            catch (Exception ex)
            {
                Log(ex.ToString());
            }
        }

        // Sends one test mail: 0 when the server took it, 2 on any error.
        public static void RunCheck(bool interactive = false)
        {
            try
            {
                if (_VerboseLogging)
                    Log("Sending test mail through SMTP server: " + SmtpServer);
                int CheckResult = new CheckSmtp.CSmtp().Send(EmailTo, EmailFrom, "PelveNia CheckSmtp test from " + Hostname, null, SmtpServer);
                string CheckResultDetails = CheckResult == 0 ? "Mail sent through SMTP server: " + SmtpServer : "Failed to send mail through SMTP server: " + SmtpServer;

                // Interactive runs neither notify nor log; LastResult is still the previous run's here.
                if (!interactive)
                {
                    if (SMSNotifyEnable)
                        Notify(CheckResult, CheckResultDetails, true);
                    if (NotifyEnabled)
                        Notify(CheckResult, CheckResultDetails);
                    if (LoggingEnabled)
                    {
                        Log2DB(CheckResult, CheckResultDetails);
                        LogRunCheckDateTime(CheckResult);
                    }
                }

                LastTime = DateTime.Now;
                LastResult = CheckResult;
                WriteStringValue(Key("GetLastStatus"), CheckResult);
                WriteStringValue(Key("GetLastStatusDetails"), CheckResultDetails);
                WriteStringValue(Key("GetLastCheckTime"), DateTime.Now.ToString(myDTFI));
            }
            catch (Exception ex)
            {
                Log(ex.ToString());
            }
        }

        public static bool Import(string FileName, bool Simulate = false)
        {
            try
            {
                if (_VerboseLogging)
                    Log("Starting Import");
                XmlDocument Doc = new XmlDocument();
                Doc.XmlResolver = null;
                Doc.Load(FileName);
                // Every parameter must be present before any is taken.
                foreach (string Name in Parameters)
                    if (SearchParameter(Doc, Name) == "**Error**")
                        return false;
                if (!Simulate)
                    foreach (string Name in Parameters)
                        SetParameter(Name, SearchParameter(Doc, Name));
                return true;
            }
            catch (Exception ex)
            {
                if (!Simulate)
                    Log(ex.ToString());
                else
                    Interaction.MsgBox(ex.ToString());
                return false;
            }
        }

        public static XmlElement Export()
        {
            try
            {
                if (_VerboseLogging)
                    Log("Starting Export");
                XmlElement Element = new XmlDocument().CreateElement(_Name);
                foreach (string Name in Parameters)
                    CreateAppendElement(Element, Name, GetParameter(Name));
                return Element;
            }
            catch (Exception ex)
            {
                Interaction.MsgBox(ex.ToString());
                return null;
            }
        }

        // Fields logged to the database: type and name
        public static string[,] GetFieldsList()
        {
            return new string[,] { { "String255", "SmtpServer" } };
        }
    }
}
