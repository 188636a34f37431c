/*
 * Opens and tracks one gateway session for a data-provider connection. The constructor parses the
 * semicolon-separated connection string into fields, optionally swaps in a datalink|token user
 * name, and calls Start. Start opens a session, logs the user on, starts the Fenteno subsystem and
 * moves State to Open; any failure sets State to Broken and rethrows. The State setter does the
 * teardown: Closed or Broken logs the user off, Broken also shuts the session down, and Available
 * is updated so the pool can reuse closed connections. Fetching holds back a Close until a read in
 * progress finishes.
 */
using System;
using System.Data;
using Agora.Engine;
using Agora.Gateway;
using System.Windows.Forms;
using System.Threading;
using System.Diagnostics;
using System.Text.RegularExpressions;
using System.Globalization;
using LS_LANGUAGE = Agora.Engine.csEngineConstants.LS_LANGUAGE;
using LS_APPLICATION = Agora.Engine.csEngineConstants.LS_APPLICATION;
using LS_DEBUG_TYPE = Agora.Engine.csEngineConstants.LS_DEBUG_TYPE;
using LS_USER_VALIDATE = Agora.Engine.csDtoUser.LS_USER_VALIDATE;
using LS_USER_VALIDATE_MODE = Agora.Engine.csDtoUser.LS_USER_VALIDATE_MODE;
using csAgora = Agora.Gateway.csAgora;


namespace Agora.DataProvider.V20
{
    public class InternalConnection
    {
        /// <summary>
        /// Used as the session URL unless the connection string supplies a URL key.
        /// </summary>
        private string mURL = "LocalClient";
        private const int MAX_RETRIES = 3;
        private string mUserName = "";
        private string mPassword = "";
        private bool mSilentLogon = false;
        private bool mSilentRunning = true;
        private LS_LANGUAGE mLanguage = LS_LANGUAGE.ENGLISH;
        private bool mPooled = false;
        private string mConnectionString = "";
        private bool mDebugging = false;
        private bool mLogging = false;
        private ConnectionState mState = ConnectionState.Closed;
        private int mId = 0;
        private csAgora mAgora = new csAgora();
        private string mSessionId = "";
        private string mDatalink = "";
        private string mToken = "";
        /// <summary>
        /// Set when Close arrives while Fetching is true; setting Fetching back to false then
        /// carries out the held-back Close.
        /// </summary>
        private bool mProvisionallyClosed = false;
        private bool mFetching = false;

        /// <summary>
        /// Setting this to false after a Close was held back runs Close again, now with Fetching
        /// false, so the logoff and the Available update happen at that point.
        /// </summary>
        public bool Fetching
        {
            get { return mFetching; }
            set 
            {
                mFetching = value;
                if (!mFetching && mProvisionallyClosed)
                {
                    Close();
                }
            }
        }

        /// <summary>
        /// Parsing runs before Start so the URL, credentials, language and logging flags are in
        /// place. If Start throws, the constructor throws and no object is returned. When both
        /// Datalink and Token are present they replace any Username and Password keys; for example,
        /// datalink=D;token=T logs on as "D|T" with an empty password.
        /// </summary>
        public InternalConnection(string ConnectionString, int Id)
        {
            mConnectionString = ConnectionString;
            mId = Id;
            ParseConnectionString(mConnectionString);
            if ((mDatalink != "") && (mToken != ""))
            {
                mUserName = mDatalink + "|" + mToken;
                mPassword = "";

            }
            Start(mURL, mUserName, mPassword);
        }

       

        public string SessionId
        {
            get { return mSessionId; }
        }
        public int ID
        {
            get { return mId; }
        }
        public string ConnectionString
        {
            get { return mConnectionString; }
        }
        /// <summary>
        /// Set true when the connection is closed normally and false when it becomes Broken. The
        /// pool hands out only connections with this flag set and clears it again on reuse. A new
        /// connection starts false, because setting Open leaves the flag unchanged.
        /// </summary>
        public bool Available = false;
        public ConnectionState State
        {
            get { return mState; }
            // mState is written before any branch, so even a held-back close reads back as Closed.
            // Connecting and Open only record the value; Closed and Broken go on to the teardown
            // below.
            set
            {

                Log("InternalConnection: State change: " + value.ToString());
                mState = value;
                if (value == ConnectionState.Closed || value == ConnectionState.Broken)
                {
                    // A Close during an active fetch is only recorded: no logoff happens and
                    // Available keeps its value until Fetching is set false.
                    if (value == ConnectionState.Closed && Fetching == true)
                    {
                        mProvisionallyClosed = true;
                        return;
                    }
                    else
                    {
                        mProvisionallyClosed = false;
                    }

                    if (value == ConnectionState.Closed && value == ConnectionState.Broken)
                    {
                        value = ConnectionState.Broken;
                    }
                    // Logoff is retried while it fails. Because Logoff runs before the counter
                    // test, a user who never logs off gets five attempts (i from 0 to 4) with four
                    // 100 ms pauses; a failure after that is ignored.
                    if (mAgora.Users.LogonDone)
                    {
                        int i = 0;
                        string logoffError = "";
                        string exc = "";

                        while (!mAgora.Users.Logoff(mUserName, ref logoffError, ref exc) && i <= MAX_RETRIES)
                        {
                            i++;
                            Thread.Sleep(100);
                        }
                    }
                    // Shutdown ends the session and calls Close, which re-enters this setter with
                    // Closed and sets mState to Closed. The assignment below restores Broken, and
                    // the Available update that follows sets the flag false.
                    if (value == ConnectionState.Broken)
                    {
                        try
                        {
                            Shutdown();

                        }
                        catch (Exception)
                        {
                        }
                        mState = ConnectionState.Broken;
                    }

                    // Closed makes the connection reusable by the pool; Broken keeps it out until
                    // the pool's cleanup removes it.
                    Available = (value != ConnectionState.Broken);

                }
            }
        }

        public bool Logging
        {
            get { return mLogging; }
        }

        public string Password
        {
            get { return mPassword; }
        }

        public string Username
        {
            get { return mUserName; }
        }

        public csAgora AgoraGateway
        {
            get { return mAgora; }
        }

        /// <summary>
        /// The steps run in a fixed order: the session must exist before Logon, and Logon must
        /// succeed before Fenteno starts. A failed step throws; the catch sets State to Broken,
        /// which logs off and shuts down whatever was started, and then rethrows to the caller.
        /// </summary>
        private void Start(string URL, string UserName, string Password)
        {
            string err = "";
            string exc = "";
            // With token logon the user name holds datalink|token, so only the datalink goes into
            // the log messages.
            string logUser = (mToken != "") ? mDatalink : UserName;
            try
            {
                State = ConnectionState.Connecting;
                // The connection string is logged with its password and token values masked.
                Log("InternalConnection: Starting Vision:" + ObfuscatePassword(mConnectionString));

                // An already active session on this gateway is shut down first, so SessionStart
                // opens a new one.
                if (mAgora.System.SessionActive)
                {
                    Shutdown();
                }

                mAgora.System.SilentRunning = true;
                Log("InternalConnection: Starting Session");
                if (!mAgora.System.SessionStart(LS_APPLICATION.IS_FENTENO_QUERY_SERVICES, ref err, URL, ""))
                {
                    throw new Exception(err);
                }
                mSessionId = mAgora.System.SessionID;
                Log("InternalConnection: Starting Session Complete. SessionId=[" + mSessionId + "]");

                Log("InternalConnection: Logging on user:" + logUser);
                LS_USER_VALIDATE ReturnCode = mAgora.Users.Logon(UserName, Password, LS_USER_VALIDATE_MODE.NORMAL, 0, ref err, ref exc);

                if (ReturnCode != LS_USER_VALIDATE.OK)
                {
                    throw new Exception("Logon failure for user '" + logUser + "'");
                }
                Log("InternalConnection: User logon complete");
                Log("InternalConnection: Starting Alrivik");
                if (!mAgora.Fenteno.System.Start(ref err))
                {
                    throw new Exception(err);
                }
                Log("InternalConnection: Alrivik started successfully");
                if (mDebugging)
                {
                    // Gateway debug logging is turned on only by the Debugging key; the Log method
                    // below is governed separately by Logging.
                    mAgora.Debug.Logging = true;
                }
                mAgora.Debug.Log("LsAgConnection.Open", "After Agora Start - Session Active", LS_DEBUG_TYPE.IS_INFO);
                State = ConnectionState.Open;
                Log("InternalConnection: Vision started successfully");
                // The language comes from the value getLanguage derived during parsing and is
                // applied once the state is Open.
                mAgora.Culture.Language = mLanguage;
            }
            catch (Exception err1)
            {
                Log("InternalConnection: VISION START EXCEPTION:" + err1.Message);
                State = ConnectionState.Broken;
                throw (err1);
            }
        }

        /// <summary>
        /// Replaces the token and password values with ??? for logging. The token pass runs first
        /// over the whole string; the password pattern then needs a trailing ';' or the end of the
        /// string. Example: "url=x;password=abc;token=t" becomes "url=x;password=???;token=???".
        /// With no password key, ";password=???" is appended, so the output always shows a password
        /// entry.
        /// </summary>
        private string ObfuscatePassword(string str)
        {
            string pat = "password((\\s)*)=((\\s)*)(?<PWD>([^;]*))(;|$)";
            Regex r = new Regex(pat, RegexOptions.IgnoreCase);
            str = Regex.Replace(str, "token((\\s)*)=([^;]*)", "token=???", RegexOptions.IgnoreCase);
            
            Match m = r.Match(str);
            if (!m.Success)
            {
                return str + ";password=???";
            }
            else
            {
                return r.Replace(str, "password=???;");              
            }
        }

        /// <summary>
        /// Splits on ';' then '='; keys are case-insensitive and unknown keys are ignored. A pair
        /// without '=' or a bad boolean is skipped silently; the other keys are still read.
        /// </summary>
        private void ParseConnectionString(string mConnectionString)
        {
            string[] arr = null;
            string l;
            string k;

            // An empty string yields one empty entry, which has no '=' and is skipped, so every
            // field keeps its default.
            arr = mConnectionString.Split(";".ToCharArray());

            try
            {
                for (int i = 0; i < (arr.Length); i++)
                {
                    if (arr[i].IndexOf("=") != 0)           // illegal connection string keyword/value pairs have '=' as 0th pos - ignore
                    {    // example left is 'user', right is the username itself
                      try
                      {
                        // The key is not trimmed, so " url=x" with a leading space matches no case
                        // and is ignored; values are not trimmed either.
                        l = arr[i].Split("=".ToCharArray())[0];
                        // Everything after the first '=' is kept, so a value may contain '='.
                        k = arr[i].Split("=".ToCharArray(), 2)[1];
                        // Keys are upper-cased before matching, and a repeated key overwrites the
                        // earlier one, so the last occurrence wins.
                        switch (l.ToUpper())
                        {
                            case "USERNAME":
                                mUserName = k;
                                break;
                            case "PASSWORD":
                                mPassword = k;
                                break;
                            case "SILENTLOGON":
                                // Convert.ToBoolean accepts only "true" or "false" in any case,
                                // with surrounding whitespace allowed; any other text throws and
                                // the key is skipped.
                                mSilentLogon = Convert.ToBoolean(k);
                                break;
                            case "SILENTRUNNING":
                                mSilentRunning = Convert.ToBoolean(k);
                                break;
                            case "URL":
                                mURL = k;
                                break;

                            case "LANGUAGE":
                                mLanguage = getLanguage(k);
                                break;
                            case "POOLED":
                                mPooled = Convert.ToBoolean(k);
                                break;

                            case "DEBUGGING":
                                mDebugging = Convert.ToBoolean(k);
                                break;
                            case "LOGGING":
                                mLogging = Convert.ToBoolean(k);
                                break;

                            case "DATALINK":
                                mDatalink = k;
                                break;
                            case "TOKEN":
                                mToken = k;
                                break;
                        }
                      }
                      catch (Exception)
                      {
                      }
                    }
                }
            }
            catch (Exception)
            {
            }
        }
        /// <summary>
        /// Resolves a language from a number or a name, trying numeric text first. A value from 1
        /// to 14 is cast straight to the enum, and any other number, such as 0 or 15, gives
        /// ENGLISH. Numeric text outside the int range makes Convert.ToInt32 throw outside this
        /// method's try; ParseConnectionString's catch then skips the key and the language keeps
        /// its default.
        /// </summary>
        private LS_LANGUAGE getLanguage(string keyword)
        {
            LS_LANGUAGE returnVal = LS_LANGUAGE.ENGLISH;
            double Dvalue = 0.0;
            
            if (Double.TryParse(keyword, NumberStyles.Integer, CultureInfo.CurrentCulture , out Dvalue))
            {
                int iValue = Convert.ToInt32(Dvalue);
                if (iValue > 0 && iValue < 15)
                {
                    returnVal = (Agora.Engine.csEngineConstants.LS_LANGUAGE)iValue;
                }
                else
                {
                    returnVal = LS_LANGUAGE.ENGLISH;
                }
                return returnVal;
            }

            
            try
            {
                string upperKeyword = keyword.ToUpper().Trim();
                // Exact names and common culture codes are matched first, after upper-casing and
                // trimming.
                switch (upperKeyword)
                {
                    case "ENGLISH":
                    case "EN":
                    case "EN-US":
                    case "EN-AU":
                    case "EN-GB":
                        returnVal = LS_LANGUAGE.ENGLISH;
                        break;

                    case "JAPANESE":
                    case "JA":
                    case "JP":
                        returnVal = LS_LANGUAGE.JAPANESE;
                        break;

                    case "FRENCH":
                    case "FR":
                        returnVal = LS_LANGUAGE.FRENCH;
                        break;

                    case "GERMAN":
                    case "DE":
                        returnVal = LS_LANGUAGE.GERMAN;
                        break;

                    case "ITALIAN":
                    case "IT":
                        returnVal = LS_LANGUAGE.ITALIAN;
                        break;

                    case "SPANISH":
                    case "ES":
                        returnVal = LS_LANGUAGE.SPANISH;
                        break;

                    case "CHINESE_S":
                    case "CHS":
                    case "ZH-CHS":
                    case "ZH-CN":
                        returnVal = LS_LANGUAGE.CHINESE_S;
                        break;

                    case "CHINESE_T":
                    case "CHT":
                    case "ZH-TW":
                    case "ZH-CHT":
                        returnVal = LS_LANGUAGE.CHINESE_T;
                        break;

                    case "KOREAN":
                    case "KR":
                    case "KO":
                        returnVal = LS_LANGUAGE.KOREAN;
                        break;

                    case  "PORTUGUESE":
                    case "PO":
                        returnVal = LS_LANGUAGE.PORTUGUESE;
                        break;

                    case "INDONESIAN":
                    case "ID":
                        returnVal = LS_LANGUAGE.INDONESIAN;
                        break;

                    case "GREEK":
                    case "EL":
                        returnVal = LS_LANGUAGE.GREEK;
                        break;

                    case "OTHER1":
                    case "O1":
                        returnVal = LS_LANGUAGE.OTHER_1;
                        break;

                    case "OTHER2":
                    case "O2":
                        returnVal = LS_LANGUAGE.OTHER_2;
                        break;

                    case "OTHER3":
                    case "O3":
                        returnVal = LS_LANGUAGE.OTHER_3;
                        break;

                    case "OTHER4":
                    case "O4":
                        returnVal = LS_LANGUAGE.OTHER_4;
                        break;

                    default:
                        // Anything else is matched by prefix, so "DE-AT" gives GERMAN and "PT-BR"
                        // gives PORTUGUESE. A code such as "ZH-HK" matches neither Chinese prefix
                        // and falls through to ENGLISH.
                        string k = keyword.ToUpper().Trim();
                        if (k.StartsWith("EN"))
                        {
                            returnVal = LS_LANGUAGE.ENGLISH;
                        }
                        else if (k.StartsWith("JA") || k.StartsWith("JP"))
                        {
                            returnVal = LS_LANGUAGE.JAPANESE;
                        }
                        else if (k.StartsWith("ES"))
                        {
                            returnVal = LS_LANGUAGE.SPANISH;
                        }
                        else if (k.StartsWith("DE"))
                        {
                            returnVal = LS_LANGUAGE.GERMAN;
                        }
                        else if (k.StartsWith("FR"))
                        {
                            returnVal = LS_LANGUAGE.FRENCH;
                        }
                        else if (k.StartsWith("IT"))
                        {
                            returnVal = LS_LANGUAGE.ITALIAN;
                        }
                        else if (k.StartsWith("ZH-C"))
                        {
                            returnVal = LS_LANGUAGE.CHINESE_S;
                        }
                        else if (k.StartsWith("ZH-T"))
                        {
                            returnVal = LS_LANGUAGE.CHINESE_T;
                        }
                        else if (k.StartsWith("KO"))
                        {
                            returnVal = LS_LANGUAGE.KOREAN;
                        }
                        else if (k.StartsWith("ID"))
                        {
                            returnVal = LS_LANGUAGE.INDONESIAN;
                        }
                        else if (k.StartsWith("EL"))
                        {
                            returnVal = LS_LANGUAGE.GREEK;
                        }
                        else if (k.StartsWith("PT"))
                        {
                            returnVal = LS_LANGUAGE.PORTUGUESE;
                        }
                        else
                        {
                            returnVal = LS_LANGUAGE.ENGLISH;
                        }
                        break;
                }
                return returnVal;
            }
            catch
            {
                // Reached when the string operations throw, for example on a null keyword.
                return LS_LANGUAGE.ENGLISH;
            }
        }

        /// <summary>
        /// Ends the session only if one is active, then runs Close so the logoff and the Available
        /// update follow the normal Closed path. Any exception is swallowed, so callers cannot tell
        /// whether shutdown succeeded.
        /// </summary>
        internal void Shutdown()
        {
            try
            {
                string err = "";
                Log("InternalConnection: Shutdown");
                if (mAgora.System.SessionActive)
                {
                    mAgora.System.SessionShutdown(ref err);
                    Close();
                }

            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Writes only when the Logging key was true. Each message is tagged with the connection id
        /// and written to the local machine's Application event log. The event source is created on
        /// first use, which needs rights to create event sources; any failure, including that one,
        /// is dropped silently.
        /// </summary>
        internal void Log(string blurb)
        {
            if (!mLogging)
            {
                return;
            }
            try
            {
                string sSource = "Vision Data Provider";
                string sLog = "Application";
                string sEvent = ".";
                string sBlurb = blurb + "; Connection ID: " + mId.ToString();               

                if (!EventLog.SourceExists(sSource, sEvent))
                {
                    EventLog.CreateEventSource(new EventSourceCreationData(sSource, sLog));
                } 
                
                EventLog myLog = new EventLog(sLog, sEvent, sSource);
                myLog.WriteEntry(sBlurb);
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Routes through the State setter, so Close means a logoff plus marking the connection
        /// available, or only a held-back mark while Fetching is set. Exceptions from the logoff
        /// path are swallowed.
        /// </summary>
        internal void Close()
        {
            try
            {
                State = ConnectionState.Closed;

            }
            catch (Exception)
            {
            }
        }


    }
}
