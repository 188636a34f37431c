// Stand-in for TX Text Control .NET (TXTextControl.TextControl): a Windows Forms control holding one document.
// Only the members the program calls. The maker's own file format can't be had: the stand-in's
// "internal Unicode format" is a file holding either RTF (it starts with "{\rtf") or plain text, in UTF-16
// with its byte-order mark or in UTF-8.
// A Word (MSWord) load takes RTF saved under a Word name, as Word itself opens it; no served package reads
// the Word binary format, so such a document is refused.
// The HTML save hands RTF to the served RtfPipe package and writes plain text as escaped paragraphs; the
// pictures of RTF are written as PNG files into "<name>_Images" beside the saved file.
using System;
using System.Drawing;
using System.Drawing.Imaging;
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

        /// <summary>The formatting of the text at the caret, which the designer code sets up.</summary>
        public Selection Selection { get; set; }

        public void Load(string path, StreamType streamType)
        {
            if (streamType != StreamType.InternalUnicodeFormat && streamType != StreamType.InternalFormat)
                throw new NotSupportedException("Load does not support " + streamType);
            string content = File.ReadAllText(path);
            _rtf = null;
            _plainText = null;
            if (content.TrimStart().StartsWith(@"{\rtf", StringComparison.Ordinal))
                _rtf = content;
            else
                _plainText = content;
        }

        public void Load(byte[] data, BinaryStreamType binaryStreamType)
        {
            if (binaryStreamType != BinaryStreamType.MSWord)
                throw new NotSupportedException("Load does not support " + binaryStreamType);
            // RTF is 7-bit text; Latin-1 keeps every byte as it is.
            string content = Encoding.GetEncoding(28591).GetString(data);
            if (!content.TrimStart().StartsWith(@"{\rtf", StringComparison.Ordinal))
                throw new NotSupportedException("The stand-in for TX Text Control can't read the Word binary format (.doc); only RTF saved as .doc loads.");
            _rtf = content;
            _plainText = null;
        }

        public void Load(string text, StringStreamType stringStreamType)
        {
            if (stringStreamType != StringStreamType.RichTextFormat)
                throw new NotSupportedException("Load does not support " + stringStreamType);
            string content = text.TrimStart('\uFEFF');
            if (!content.TrimStart().StartsWith(@"{\rtf", StringComparison.Ordinal))
                throw new FormatException("The text is not in Rich Text Format.");
            _rtf = content;
            _plainText = null;
        }

        public void Save(string path, StreamType streamType, SaveSettings saveSettings)
        {
            if (streamType != StreamType.HTMLFormat)
                throw new NotSupportedException("Save does not support " + streamType);
            string body;
            if (_rtf != null)
            {
                string name = Path.GetFileNameWithoutExtension(path);
                string images = Path.Combine(Path.GetDirectoryName(Path.GetFullPath(path)), name + "_Images");
                int count = 0;
                RtfPipe.RtfHtmlSettings settings = new RtfPipe.RtfHtmlSettings();
                settings.ImageUriGetter = picture =>
                {
                    Directory.CreateDirectory(images);
                    count++;
                    string file = "image" + count + ".png";
                    using (Image image = Image.FromStream(new MemoryStream(picture.Bytes)))
                        image.Save(Path.Combine(images, file), ImageFormat.Png);
                    return name + "_Images/" + file;
                };
                body = RtfPipe.Rtf.ToHtml(_rtf, settings);
            }
            else
            {
                StringBuilder sb = new StringBuilder();
                string text = (_plainText ?? "").Replace("\r\n", "\n").Replace('\r', '\n');
                foreach (string line in text.Split('\n'))
                    sb.Append("<p>").Append(WebUtility.HtmlEncode(line)).Append("</p>\r\n");
                body = sb.ToString();
            }
            string head = "<meta charset=\"utf-8\">\r\n";
            if (saveSettings != null && !string.IsNullOrEmpty(saveSettings.DocumentBasePath))
                head += "<base href=\"" + WebUtility.HtmlEncode(saveSettings.DocumentBasePath) + "\">\r\n";
            string html = "<!DOCTYPE html>\r\n<html>\r\n<head>\r\n" + head + "</head>\r\n<body>\r\n"
                + body + "\r\n</body>\r\n</html>\r\n";
            File.WriteAllText(path, html, new UTF8Encoding(false));
            if (saveSettings != null)
                saveSettings.SavedFile = path;
        }
    }
}
