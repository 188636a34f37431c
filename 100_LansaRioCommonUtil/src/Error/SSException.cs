using System;
using System.Reflection;
using System.Runtime.Serialization;
using System.Text;

using LansaRio.Common.Util.I18N;

namespace LansaRio.Common.Util.Error
{
  /// <summary>
  /// Base class for application exceptions. Messages and the exception id are read from
  /// static string fields declared by the concrete exception type and are formatted with
  /// the context values given when the exception is created.
  /// </summary>
  public abstract class SSException : ApplicationException
  {
    /// <summary>Name of the static field holding the user message</summary>
    public static readonly string USER_MESSAGE_FIELDNAME = "__SSRES__USER";
    /// <summary>Name of the static field holding the detail message</summary>
    public static readonly string DETAIL_MESSAGE_FIELDNAME = "__SSRES__DETAIL";
    /// <summary>Name of the static field holding the exception id</summary>
    public static readonly string EXCEPTION_ID_FIELDNAME = "EXCEPTION_ID";
    /// <summary>Resource key suffix used to look up a translated user message</summary>
    public static readonly string USER_MESSAGE_KEY_SUFFIX = "user";

    /// <summary>
    /// Read once per process, so a change of culture after the type is first used does not affect
    /// the placeholder text.
    /// </summary>
    private static string UNASSIGNED_TEXT = NamespaceResources.GetText(typeof(SSException), "UnassignedText", "unassigned");

    protected SSException() : this((Exception)null, new object[0])
    {
    }

    protected SSException(params object[] context) : this((Exception)null, context)
    {
    }

    protected SSException(Exception cause) : this(cause, new object[0])
    {
    }

    /// <summary>
    /// A null message is given to the base type on purpose, because Message is overridden to build
    /// the text from fields.
    /// </summary>
    protected SSException(Exception cause, params object[] context) : base(null, cause)
    {
      // Context maps null to an empty array, so the formatting code below always has an array to
      // work with.
      Context = context;
    }

    protected SSException(SerializationInfo info, StreamingContext context) : base(info, context)
    {
      // The cached texts and id are restored instead of looked up again, so a deserialised
      // exception keeps the text it had when it was serialised, provided that text had been read
      // before serialisation.
      _internalUserMessage = info.GetString("_internalUserMessage");
      _errorContext = (object[])info.GetValue("_errorContext", typeof(object[]));
      _internalDetailMessage = info.GetString("_internalDetailMessage");
      _internalExceptionId = info.GetString("_internalExceptionId");
      _errorIdRef = info.GetString("_errorIdRef");
    }

    /// <summary>
    /// The exception message - the same as <see cref="DetailMessage" />
    /// </summary>
    public override string Message
    {
      get { return DetailMessage; }
    }

    /// <summary>
    /// The message for the user, translated where a translation exists, formatted with the context values
    /// </summary>
    public virtual string UserMessage
    {
      get
      {
        string message = TranslatedUserMessage;
        if (message == null)
        {
          message = InternalUserMessage;
        }
        // A message with no placeholders passes through Format unchanged, apart from doubled
        // braces. Literal braces in resource text must therefore be escaped.
        if (message != null && _errorContext != null)
        {
          try
          {
            // A template that asks for more values than the context holds, such as "{3}" with
            // three values, throws FormatException, which is turned into a diagnostic message
            // below instead of being thrown from a getter.
            message = string.Format(message, _errorContext);
          }
          catch (FormatException e)
          {
            message = string.Format("Failed to format exception message for Exception class {0}.  Text of Exception is '{1}'.  FormatException reported is '{2}'",
              GetType().FullName, message, e.Message);
          }
        }
        return message;
      }
    }

    /// <summary>
    /// The detail message (falling back to the user message), formatted with the context values
    /// </summary>
    public virtual string DetailMessage
    {
      get
      {
        // No translation is looked up here, so the detail message, and with it Message, always
        // uses the text declared on the type.
        string message = InternalDetailMessage;
        if (message == null)
        {
          message = InternalUserMessage;
        }
        if (message != null && _errorContext != null)
        {
          try
          {
            message = string.Format(message, _errorContext);
          }
          catch (FormatException e)
          {
            message = string.Format("Failed to format exception message for Exception class {0}.  Text of Exception is '{1}'.  FormatException reported is '{2}'",
              GetType().FullName, message, e.Message);
          }
        }
        return message;
      }
    }

    /// <summary>
    /// Additional code appended to the exception id (empty by default)
    /// </summary>
    public virtual string AuxiliaryCode
    {
      get { return ""; }
    }

    /// <summary>
    /// The id of this exception, or a placeholder if the exception type declares none
    /// </summary>
    public virtual string ExceptionId
    {
      get
      {
        string id = InternalExceptionId;
        if (id == null)
        {
          id = "<" + UNASSIGNED_TEXT + ">";
        }
        return id;
      }
    }

    /// <summary>
    /// The exception id, followed by the auxiliary code if there is one
    /// </summary>
    public virtual string ExceptionRef
    {
      get
      {
        // A null or blank code leaves just the id, with no trailing "-".
        if (AuxiliaryCode == null || AuxiliaryCode.Trim().Length == 0)
        {
          return ExceptionId;
        }
        return ExceptionId + "-" + AuxiliaryCode;
      }
    }

    /// <summary>
    /// The references of this exception and all inner exceptions of this kind, separated by ':'
    /// </summary>
    public virtual string ErrorIdRef
    {
      get
      {
        // The reference chain is cached on first read and also serialised, so later changes to the
        // chain are not seen.
        if (_errorIdRef == null)
        {
          StringBuilder refs = new StringBuilder();
          bool first = true;
          // Exceptions of other types in the chain are skipped but still walked through. For
          // example "1-5:<unassigned>" would come from this exception wrapping an SSException with
          // no id.
          for (Exception current = this; current != null; current = current.InnerException)
          {
            SSException ssException = current as SSException;
            if (ssException != null)
            {
              if (!first)
              {
                refs.Append(":");
              }
              refs.Append(ssException.ExceptionRef);
              first = false;
            }
          }
          _errorIdRef = refs.ToString();
        }
        return _errorIdRef;
      }
    }

    protected string TranslatedUserMessage
    {
      get { return NamespaceResources.GetText(GetType(), USER_MESSAGE_KEY_SUFFIX); }
    }

    protected object[] Context
    {
      get { return _errorContext; }
      // Null is stored as an empty array so that the formatting in UserMessage and DetailMessage
      // runs and does not dereference null.
      set { _errorContext = (value == null) ? new object[0] : value; }
    }

    protected string InternalUserMessage
    {
      get
      {
        if (_internalUserMessage == null)
        {
          // A missing field leaves the cache null, so the reflection lookup is repeated on every
          // read for types that declare no message.
          _internalUserMessage = GetStringFieldValue(USER_MESSAGE_FIELDNAME);
        }
        return _internalUserMessage;
      }
    }

    protected string InternalDetailMessage
    {
      get
      {
        if (_internalDetailMessage == null)
        {
          _internalDetailMessage = GetStringFieldValue(DETAIL_MESSAGE_FIELDNAME);
        }
        return _internalDetailMessage;
      }
    }

    protected string InternalExceptionId
    {
      get
      {
        if (_internalExceptionId == null)
        {
          _internalExceptionId = GetStringFieldValue(EXCEPTION_ID_FIELDNAME);
        }
        return _internalExceptionId;
      }
    }

    public override void GetObjectData(SerializationInfo info, StreamingContext context)
    {
      base.GetObjectData(info, context);
      info.AddValue("_internalUserMessage", _internalUserMessage);
      info.AddValue("_errorContext", _errorContext);
      info.AddValue("_internalDetailMessage", _internalDetailMessage);
      info.AddValue("_internalExceptionId", _internalExceptionId);
      info.AddValue("_errorIdRef", _errorIdRef);
    }

    // Reads a static string field of the concrete exception type, or null if there is none
    private string GetStringFieldValue(string fieldname)
    {
      // GetField without FlattenHierarchy does not find private static fields of a base type, so
      // each concrete exception type should declare its own fields.
      FieldInfo field = GetType().GetField(fieldname, BindingFlags.Static | BindingFlags.Public | BindingFlags.NonPublic);
      // A field of the right name but another type is treated as absent and not cast.
      if (field != null && field.FieldType == typeof(string))
      {
        return (string)field.GetValue(this);
      }
      return null;
    }

    private object[] _errorContext;
    private string _internalDetailMessage;
    private string _internalUserMessage;
    private string _internalExceptionId;
    private string _errorIdRef;
  }
}
