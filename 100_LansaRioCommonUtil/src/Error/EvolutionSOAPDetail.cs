using System;
using System.Xml;

namespace LansaRio.Common.Util.Error
{
    /// <summary>
    /// Class that takes xml element node and parses known nodes that relate to Evolution Soap exception messages..
    /// </summary>
    public class EvolutionSOAPDetail
    {
        // actual error id if supplied..
        private string _errorId = string.Empty;

        // the actual stack trace as it occurs in the xml node..
        private string _stackTrace = string.Empty;

        // actual user message..
        private string _userMessage = string.Empty;

        // actual detail message..
        private string _detailMessage = string.Empty;

        /// <summary>
        /// Constructor requires MSDN Evolution like exception node xpath..
        /// </summary>
        /// <param name="elemRoot"></param>
        public EvolutionSOAPDetail(XmlElement elemRoot)
        {
            // attempt to resolve the nodes..
            _errorId = GetSubNodeText(elemRoot, SOAPAdapter.NODE_EXCEPTION_ID);
            // Null when the child element is absent.
            _userMessage = GetSubNodeText(elemRoot, SOAPAdapter.NODE_USER_MESSAGE);
            // A missing StackTrace child leaves the stack trace null.
            _stackTrace = GetSubNodeText(elemRoot, SOAPAdapter.NODE_STACK_TRACE);
            _stackTrace = _stackTrace == null ? null : ProcessCRLF(_stackTrace);
            // Null when the DetailMessage child is absent.
            _detailMessage = GetSubNodeText(elemRoot, SOAPAdapter.NODE_DETAIL_MESSAGE);

            if (_detailMessage != null && _detailMessage.Length == 0)
            {
                // Present but empty is normalised to null.
                _detailMessage = null;
            }
        }

        /// <summary>
        /// Error id of the exception that occured remotely..
        /// </summary>
        public string ErrorId
        {
            get
            {
                return _errorId;
            }
        }

        /// <summary>
        /// User message exception occured remotely..
        /// </summary>
        public string UserMessage
        {
            get
            {
                return _userMessage;
            }
        }

        /// <summary>
        /// Detail message that occured remotely..
        /// </summary>
        public string DetailMessage
        {
            get
            {
                return _detailMessage;
            }
        }

        /// <summary>
        /// Stack trace of the remote exception..
        /// </summary>
        public string StackTrace
        {
            get
            {
                return _stackTrace;
            }
        }

        /// <summary>
        /// Base method to resolve node types suppled by constructor..
        /// </summary>
        /// <param name="elemRoot"></param>
        /// <param name="elem"></param>
        /// <returns></returns>
        public string GetSubNodeText(XmlElement elemRoot, string elem)
        {
            // Stays null when no matching child element exists.
            string val = null;

            // look for child node..
            XmlNode child = elemRoot.SelectSingleNode("*[namespace-uri(.)='" + SOAPAdapter.NAMESPACE_EVOLUTION_FAULT_DETAILS + "' and local-name(.)='" + elem + "']");

            XmlElement childElem = child as XmlElement;

            if (childElem != null)
            {
                // InnerText joins all descendant text, so nested markup is flattened.
                val = childElem.InnerText;
            }

           return val;
        }

        // Obtain LF line terminators that are stored as plain LF and also display current exceptions that were stored with CR and LF..
        private string ProcessCRLF(string val)
        {
            // The capacity is only a hint. Converting LF to CRLF can make the output longer.
            System.Text.StringBuilder sb = new System.Text.StringBuilder(val.Length);

            // Tracks a pending CR so CRLF becomes a single newline. "a\r\nb" gives one newline,
            // and "a\rb" also gives one.
            bool carriageReturn = false;

            foreach (char c in val)
            {
                // we like CRLF and LF and CR..
                if (c == '\r') 
                {
                    // Two CRs in a row make the first one a newline of its own.
                    if (carriageReturn)
                    {
                        sb.Append(Environment.NewLine);
                    }

                    // enough already..
                    carriageReturn = true;
                }
                else if (c == '\n') 
                {
                    // convert these to CRLF..
                    sb.Append(Environment.NewLine);

                    // disallow the other logic path from catching a CR before this..
                    carriageReturn = false;
                }
                else
                {
                    // A lone CR followed by text becomes a newline.
                    if (carriageReturn)
                    {
                        // if the last char was a CR, put it in..
                        sb.Append(Environment.NewLine);
                    }

                    // append next char..
                    sb.Append(c);
                    // A trailing CR at the end of the input is dropped.
                    carriageReturn = false;
                }
            }

            return sb.ToString();
        }
    }
}
