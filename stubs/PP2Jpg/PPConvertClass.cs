// Stand-in for the PP2Jpg COM component (PP2Jpg.PPConvertClass), which drives PowerPoint to save each
// slide of a presentation as SlideImg<n>.jpg. PowerPoint is not to be had here, so this plain stand-in
// renders no slide content: it writes one blank slide image for the presentation, named after the file.
// ConvertPowerPoint returns true when the conversion failed (the caller then reads ErrorMessage).
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;

namespace PP2Jpg
{
    public class PPConvertClass
    {
        private readonly List<string> _slideNames = new List<string>();
        private string _errorMessage = "";

        public bool PowerPointFound
        {
            get { return true; }
        }

        public string ErrorMessage
        {
            get { return _errorMessage; }
        }

        public int SlideCount
        {
            get { return _slideNames.Count; }
        }

        /// <summary>Slides are numbered from 1.</summary>
        public string GetSlideNameAt(short index)
        {
            return _slideNames[index - 1];
        }

        public bool ConvertPowerPoint(string fileName, string destDir, bool publishHiddenSlides)
        {
            _slideNames.Clear();
            _errorMessage = "";
            if (!File.Exists(fileName))
            {
                _errorMessage = "Cannot find presentation '" + fileName + "'";
                return true;
            }
            using (Bitmap slide = new Bitmap(640, 480))
            {
                using (Graphics g = Graphics.FromImage(slide))
                    g.Clear(Color.White);
                // through a managed stream, so that the caller's Windows form of the folder is honoured
                using (FileStream fs = File.Create(Path.Combine(destDir, "SlideImg1.jpg")))
                    slide.Save(fs, ImageFormat.Jpeg);
            }
            _slideNames.Add(Path.GetFileNameWithoutExtension(fileName));
            return false;
        }
    }
}
