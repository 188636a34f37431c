// Stand-in for TX Text Control .NET (TXTextControl.TextControl): a Windows Forms control holding one document.
// Only the members the program calls. The maker's own file format can't be had: the stand-in's
// "internal Unicode format" is a file holding either RTF (it starts with "{\rtf") or plain text, in UTF-16
// with its byte-order mark or in UTF-8.
// The HTML save hands RTF to the served RtfPipe package and writes plain text as escaped paragraphs.
using System;
using System.IO;
using System.Net;
using System.Text;
using System.Windows.Forms;

namespace TXTextControl
{
    public class TextControl : Control
    {
        private string _rtf;
        private string _plainText;

        public void Load(string path, StreamType streamType)
        {
            if (streamType != StreamType.InternalUnicodeFormat)
                throw new NotSupportedException("Load does not support " + streamType);
            string content = File.ReadAllText(path);
            _rtf = null;
            _plainText = null;
            if (content.TrimStart().StartsWith(@"{\rtf", StringComparison.Ordinal))
                _rtf = content;
            else
                _plainText = content;
        }

        public void Save(string path, StreamType streamType, SaveSettings saveSettings)
        {
            if (streamType != StreamType.HTMLFormat)
                throw new NotSupportedException("Save does not support " + streamType);
            string body;
            if (_rtf != null)
            {
                body = RtfPipe.Rtf.ToHtml(_rtf);
            }
            else
            {
                StringBuilder sb = new StringBuilder();
                string text = (_plainText ?? "").Replace("\r\n", "\n").Replace('\r', '\n');
                foreach (string line in text.Split('\n'))
                    sb.Append("<p>").Append(WebUtility.HtmlEncode(line)).Append("</p>\r\n");
                body = sb.ToString();
            }
            string html = "<!DOCTYPE html>\r\n<html>\r\n<head>\r\n<meta charset=\"utf-8\">\r\n</head>\r\n<body>\r\n"
                + body + "\r\n</body>\r\n</html>\r\n";
            File.WriteAllText(path, html, new UTF8Encoding(false));
        }
    }
}
