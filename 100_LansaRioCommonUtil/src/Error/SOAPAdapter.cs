using System;
using System.Collections;
using System.Web.Services.Protocols;
using System.Xml;
using System.Web;
using NFXP = LansaRio.Common.Util.Error;
using NLog = LansaRio.Common.Util.Logging;

namespace LansaRio.Common.Util.Error
{
    #region SOAPAdapter

    /// <summary>
    /// Class that adapts [Web Service] SOAPException infromation to an Evolution compatible form and provides mechanism to map incomming Evolution SOAP exceptions
    ///  to .NET SSException types.
    /// </summary>
    /// <remarks>
    /// There was an issue with upgrading to .NET Exceptions where the 'Detail' xml node was not preserved at the client app. Evolution (.NET or Java) clients would
    /// drop down to a default condition and not be provided with specific exception data.
    /// 
    /// To try and trap for a regular Evolution SOAP fault and throw the associated Evolution SSExceptions - this code has been added to attempt the conversion.
    /// 
    /// Soap exception nodes
    /// --------------------
    /// We are still providing the %NODE_SOAP_EXCEPTION elements - because if somebody fails to catch these and then calls Exception.GetBaseException then we can still return them that too..
    /// 
    /// </remarks>
    public class SOAPAdapter
    {
        #region constants

        /// <summary>
        /// Namespace to use when referencing Evolution SOAP fault detail nodes
        /// </summary>
        public static string NAMESPACE_EVOLUTION_FAULT_DETAILS = @"http://www.lansario.com/Evolution/Faults/v1.0";

        /// <summary>
        /// Evolution SOAP Exception node to use when dealing with SSExceptions..
        /// </summary>
        public static readonly string NODE_EVOLUTION = "Evolution";

        /// <summary>
        /// The user message node name when describing Evolution fault details..
        /// </summary>
        public static readonly string NODE_USER_MESSAGE = "UserMessage";

        /// <summary>
        /// Detail message node when describing Evolution fault details
        /// </summary>
        public static readonly string NODE_DETAIL_MESSAGE = "DetailMessage";

        /// <summary>
        /// Auxilliary code node when describing Evolution fault details..
        /// </summary>
        public static readonly string NODE_AUXILIARY_CODE = "AuxiliaryCode";

        /// <summary>
        /// Error code identifier reference node when describing Evolution fault details
        /// </summary>
        public static readonly string NODE_ERROR_ID_REF = "ErrorIdRef";

        /// <summary>
        /// Exception Id node when describing specific Evolutioni fault details..
        /// </summary>
        public static readonly string NODE_EXCEPTION_ID = "ExceptionId";

        /// <summary>
        /// Exception Ref node when describing specific Evolution fault details
        /// </summary>
        public static readonly string NODE_EXCEPTION_REF = "ExceptionRef";

        /// <summary>
        /// Simple SOAP exception details node..
        /// </summary>
        public static readonly string NODE_SOAP_EXCEPTION = "SoapException";

        /// <summary>
        /// Detailed exception inforamtion node..
        /// </summary>
        public static readonly string NODE_EXCEPTION = "Exception";

        /// <summary>
        /// Exception stack trace node..
        /// </summary>
        public static readonly string NODE_STACK_TRACE = "StackTrace";

        // the text used in the SoapException to describe the error in some way..
        private static readonly string SOAP_EXCEPTION_TEXT = "Server fault occurred processing SOAP request (server:'{0}')";

        // the text used in the SoapException to describe the error in some way, plus the path to the request
        private static readonly string SOAP_EXCEPTION_WITH_CONTEXT_TEXT = "Server fault occurred processing SOAP request (server='{0}', method='{1}')";

        // the logger..
        private static readonly NLog.ISSLog s_log = new NLog.SSLog(typeof(SOAPAdapter));

        #endregion

        #region ctors

        // disallow creation..
        private SOAPAdapter()
        {
        }

        #endregion

        #region ConvertSOAPException

        /// <summary>
        /// Method uses the provided SoapExcpetion to reference any Evoltuion specific nodes, convert these nodes
        /// into SSExceptions and return a wrapped exception back to the caller.
        /// </summary>
        /// <param name="ex"></param>
        /// <returns></returns>
        public static Exception ConvertEvolutionSOAPException(SoapException ex)
        {
            // Any failure while reading the fault detail is logged and swallowed, and the original
            // SoapException is returned unchanged.
            try
            {
                #region locate specific Evolution fault nodes within Soap envelope..

                // get the exception info that housed the exception - should always be there as long as the Web Service implementation
                // uses this class..
                string xpath = string.Format("./*[namespace-uri(.)='{0}' and local-name(.)='{3}']/*[namespace-uri(.)='{0}' and (local-name(.)='{1}' or local-name(.)='{2}')]",
                    NAMESPACE_EVOLUTION_FAULT_DETAILS, NODE_EXCEPTION, NODE_SOAP_EXCEPTION, NODE_EVOLUTION);

                // The XPath is relative to the detail node, so it matches the Exception or
                // SoapException elements in the fault namespace that sit under its Evolution
                // element. If Detail is null this throws, which ends up in the catch
                // below.
                XmlNodeList nodes = ex.Detail.SelectNodes(xpath);

                // When nothing matches, control falls through to return the original exception.
                if (nodes.Count > 0)
                {
                    #region loop through exception nodes and create EvolutionSOAPDetailEntryException based on data..
                    
                    ArrayList details = new ArrayList();

                    foreach (XmlNode n in nodes)
                    {
                        // each of the child nodes - exception or soapexception should be element nodes - deal with only these..
                        XmlElement el = n as XmlElement;

                        if (el != null)
                        {
                            // add to a detail array then we can step through this list later..
                            details.Add(new EvolutionSOAPDetail(el));
                        }
                    }

                    // now that we have a collection of SOAP Details - lets create the appropriate exception stuff..
                    Exception rex = null;

                    // Walks backwards so the first node becomes the outermost exception. For three
                    // details [A,B,C], C is built first, then B wraps C, then A wraps B.
                    for (int i = details.Count - 1; i >= 0; i--)
                    {
                        // details only ever holds objects built from non-null elements, so det is
                        // never null here.
                        EvolutionSOAPDetail det = (EvolutionSOAPDetail)details[i];

                        if (det != null)
                        {
                            rex = new EvolutionSOAPDetailEntryException(det, rex);
                        }
                        else
                        {
                            rex = new EvolutionSOAPDetailEntryException(det);
                        }
                    }

                    // Returns the outermost exception, built from the first matching node.
                    return rex;

                    #endregion
                }

                #endregion
            }
            catch (Exception internalEx)
            {
                // ignore but log.. provide the orginal as this was where the error occured..
                s_log.Error(internalEx.Message, internalEx);
            }

            // Reached when no Evolution nodes were found or when conversion failed.
            return ex;
        }

        #endregion

        #region CreateSoapException

        /// <summary>
        /// Create an SoapException object that is laid out with the Evolution details nodes in mind. This allows
        /// the caller to not have to stuff around with writing the EvolutionDetails specific code, and provides
        /// some http context
        /// </summary>
        /// <param name="ex"></param>
        /// <param name="context"></param>
        /// <returns></returns>
        public static SoapException CreateSoapException(Exception ex, HttpContext context)
        {
            // create an xml document so that we can add xml nodes that are specific to Evolution faults..
            XmlDocument doc = new XmlDocument();

            // create a root detail node - this is required by .NET client apps to see the type of fault like Evolution..
            XmlNode rootNode = doc.CreateNode(XmlNodeType.Element, SoapException.DetailElementName.Name, SoapException.DetailElementName.Namespace);

            // child node under this detail..
            XmlNode detailRootNode = doc.CreateNode(XmlNodeType.Element, NODE_EVOLUTION, NAMESPACE_EVOLUTION_FAULT_DETAILS);

            // loop through each exception in the chain and add the Evolution specific details to the fault node..
            do
            {
                #region determine outer exception fault code type - or create the standard one..

                // create the exception node..
                XmlNode detailNode = null;

                // SSException is checked first so its richer fields are written. Each exception in
                // the chain gets one child element under the Evolution node, in order from
                // outermost to innermost.
                if (ex is SSException)
                {
                    detailNode = doc.CreateElement(NODE_EXCEPTION, NAMESPACE_EVOLUTION_FAULT_DETAILS);

                    SSException sex = ex as SSException;

                    // create the other nodes..
                    XmlNode nUserMessage = CreateElementWithText(doc, NODE_USER_MESSAGE, NAMESPACE_EVOLUTION_FAULT_DETAILS, sex.UserMessage);
                    // CreateElementWithText appends a text node even when the value is null or
                    // empty, so every field element is always present.
                    XmlNode nDetailMessage = CreateElementWithText(doc, NODE_DETAIL_MESSAGE, NAMESPACE_EVOLUTION_FAULT_DETAILS, sex.DetailMessage);
                    XmlNode nAuxCode = CreateElementWithText(doc, NODE_AUXILIARY_CODE, NAMESPACE_EVOLUTION_FAULT_DETAILS, sex.AuxiliaryCode);
                    XmlNode nErrIdRef = CreateElementWithText(doc, NODE_ERROR_ID_REF, NAMESPACE_EVOLUTION_FAULT_DETAILS, sex.ErrorIdRef);
                    XmlNode nExceptionIdRef = CreateElementWithText(doc, NODE_EXCEPTION_ID, NAMESPACE_EVOLUTION_FAULT_DETAILS, sex.ExceptionId);
                    XmlNode nExceptionRef = CreateElementWithText(doc, NODE_EXCEPTION_REF, NAMESPACE_EVOLUTION_FAULT_DETAILS, sex.ExceptionRef);

                    // append them to the exception node..
                    detailNode.AppendChild(nUserMessage);
                    // Child order is UserMessage, DetailMessage, AuxiliaryCode, ErrorIdRef,
                    // ExceptionId, ExceptionRef. Readers look children up by name, not by
                    // position.
                    detailNode.AppendChild(nDetailMessage);
                    detailNode.AppendChild(nAuxCode);
                    detailNode.AppendChild(nErrIdRef);
                    detailNode.AppendChild(nExceptionIdRef);
                    detailNode.AppendChild(nExceptionRef);
                }
                else if (ex is SoapException)
                {
                    // A nested SoapException is written under the SoapException node name. Its own
                    // detail is copied below it.
                    detailNode = doc.CreateElement(NODE_SOAP_EXCEPTION, NAMESPACE_EVOLUTION_FAULT_DETAILS);

                    SoapException sex = ex as SoapException;

                    // create the other nodes..
                    XmlNode nUserMessage = CreateElementWithText(doc, NODE_USER_MESSAGE, NAMESPACE_EVOLUTION_FAULT_DETAILS, sex.Message);
                    // SoapException has no separate user message, so Message fills both fields.
                    XmlNode nDetailMessage = CreateElementWithText(doc, NODE_DETAIL_MESSAGE, NAMESPACE_EVOLUTION_FAULT_DETAILS, sex.Message);

                    // append them to the exception node..
                    detailNode.AppendChild(nUserMessage);
                    detailNode.AppendChild(nDetailMessage);

                    // ImportNode is needed because the detail belongs to another XmlDocument, and
                    // appending it directly would throw.
                    if (sex.Detail != null)
                    {
                        // import the node (it exists already so import it)
                        XmlNode nDetail = doc.ImportNode(sex.Detail, true);

                        // add the node to the document..
                        detailNode.AppendChild(nDetail);
                    }
                }
                else
                {
                    // create the exception node..
                    detailNode = doc.CreateElement(NODE_EXCEPTION, NAMESPACE_EVOLUTION_FAULT_DETAILS);
                    
                    // create the other nodes..
                    XmlNode nUserMessage = CreateElementWithText(doc, NODE_USER_MESSAGE, NAMESPACE_EVOLUTION_FAULT_DETAILS, ex.Message);
                    // Plain exceptions also use Message for both the user and detail text.
                    XmlNode nDetailMessage = CreateElementWithText(doc, NODE_DETAIL_MESSAGE, NAMESPACE_EVOLUTION_FAULT_DETAILS, ex.Message);

                    // append them to the exception node..
                    detailNode.AppendChild(nUserMessage);
                    detailNode.AppendChild(nDetailMessage);
                }

                #endregion

                // combine stack trace and class information..
                System.Text.StringBuilder sb = new System.Text.StringBuilder();
                // The stack trace is prefixed with the exception type name and a CRLF. The
                // client's ProcessCRLF normalises these line endings again.
                sb.Append(ex.GetType().FullName);
                sb.Append("\r\n");
                sb.Append(ex.StackTrace);
                    
                // add the stack trace separately..
                XmlNode nStackTrace = CreateElementWithText(doc, NODE_STACK_TRACE, NAMESPACE_EVOLUTION_FAULT_DETAILS, sb.ToString());

                // append it to the exception source node..
                detailNode.AppendChild(nStackTrace);

                // append node to the main error node..
                detailRootNode.AppendChild(detailNode);

                // now get the inner exception details..
                Exception innerEx = ex.InnerException;
                // Advancing to InnerException ends the loop after the innermost exception, so the
                // chain always produces at least one node.
                ex = innerEx;
            }
            while (ex != null);

            // append the detail root node to the soap detail node..
            rootNode.AppendChild(detailRootNode);

            // The fault message includes the local machine name. With a request, it also includes
            // the path and the full request URL as the actor.
            SoapException soapEx = null;

            if (context != null)
            {
                // context.Request throws outside a request, so context must come from an active
                // request.
                string contextString = string.Format(SOAP_EXCEPTION_WITH_CONTEXT_TEXT, System.Windows.Forms.SystemInformation.ComputerName, context.Request.Path);

                // replace the soap exception..
                soapEx = new SoapException(contextString, SoapException.ServerFaultCode, context.Request.Url.AbsoluteUri, rootNode);
            }
            else
            {
                // all ok if no context is supplied - maybe there is no request path? and if it is a soap request how tf would you be here if there wasn't..
                string contextString = string.Format(SOAP_EXCEPTION_TEXT, System.Windows.Forms.SystemInformation.ComputerName);

                // replace the soap exception..
                soapEx = new SoapException(contextString, SoapException.ServerFaultCode, "<missing context>", rootNode);
            }

            // return the SoapException for the caller to throw..
            return soapEx;
        }

        // private method to create an element with a supplied text inner xml..
        private static XmlNode CreateElementWithText(XmlDocument doc, string qualifiedName, string namespaceURI, string text)
        {
            // qntd..
            XmlNode node = doc.CreateElement(qualifiedName, namespaceURI);

            // add the inner text..
            XmlNode textNode = doc.CreateTextNode(text);

            // add to the node..
            node.AppendChild(textNode);

            // The node is returned unattached, and the caller decides where it goes.
            return node;
        }

        #endregion

        #region EvolutionSOAPDetailEntryException

        /// <summary>
        /// Mapper class to map SSException data under Evolution SOAP Detail nodes into a .NET exception - where one of the nodes supplied by call 
        /// to constructor may not be a SSException.
        /// </summary>
        public class EvolutionSOAPDetailEntryException : SSException
        {
            // actual details from SOAP exceptions..
            private EvolutionSOAPDetail _detail;

            /// <summary>
            /// Construtor takes a soap detail node..
            /// </summary>
            /// <param name="detail"></param>
            public EvolutionSOAPDetailEntryException(EvolutionSOAPDetail detail)
            {
                // No inner exception is passed, so this exception ends the chain.
                _detail = detail;
            }

            /// <summary>
            /// Constructor takes a soap detail node and a System.Exception that will map to the inner exception within the 'SE' namespace
            /// </summary>
            /// <param name="detail"></param>
            /// <param name="inner"></param>
            public EvolutionSOAPDetailEntryException(EvolutionSOAPDetail detail, Exception inner) : base(inner)
            {
                // inner is the exception built from the next detail node, which preserves the
                // remote chain.
                _detail = detail;
            }

            /// <summary>
            /// Returns the inner text of the exception user message node
            /// </summary>
            public override string UserMessage
            {
                get
                {
                    // Throws NullReferenceException if the detail is null.
                    return _detail.UserMessage;
                }
            }

            /// <summary>
            /// Returns the inner text of the exception detail message node
            /// </summary>
            public override string DetailMessage
            {
                get
                {
                    // This returns the user message, not the detail message, so both properties
                    // give the same text.
                    return _detail.UserMessage;
                }
            }

            /// <summary>
            /// The stack trace of the exception in it's original vorm with CRLF delimited lines..
            /// </summary>
            public string EvoStackTrace
            {
                get
                {
                    // Line endings were already normalised by EvolutionSOAPDetail.
                    return _detail.StackTrace;
                }
            }
        }

        #endregion
    }

    #endregion
}
