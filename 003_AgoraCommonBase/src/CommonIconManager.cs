/*
 * Loads an icon file from a stream, splits each image inside it into a standalone single-image
 * Icon, and answers lookups by size and colour style. The constructor copies the whole stream into
 * memory. It then parses the 6-byte header and one 16-byte directory entry per image in file
 * order, rebuilds each image as its own icon file in memory, and tags it with a style derived from
 * its bit count and width. The parsing state is dropped once Initialise finishes, so later calls
 * work only on the list of styled icons. FindIcon tries an exact style first; then, by preference,
 * it tries neighbouring sizes or the other colour family, falling back to a shared error icon or
 * the first kept icon.
 */
using System;
using System.IO;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Agora.Common.Base
{
    /// <summary>
    /// Flags which of the eight recognised icon styles a file contains; GetIconDetail sets a flag
    /// to true for each style it finds, and every flag not found stays false.
    /// </summary>
    public class CommonIconDetail
    {
        /// <summary>
        /// The xp flags stand for entries with a 32-bit colour depth and the tc flags for entries
        /// of any other depth, following ConvertIconEntryToStyle; the number is the image width in
        /// pixels.
        /// </summary>
        private bool _xp16;
        private bool _xp24;
        private bool _xp32;
        private bool _xp48;
        private bool _tc16;
        private bool _tc24;
        private bool _tc32;
        private bool _tc48;

        public bool xp16
        {
            get { return this._xp16; }
            set { this._xp16 = value; }
        }

        public bool xp24
        {
            get { return this._xp24; }
            set { this._xp24 = value; }
        }

        public bool xp32
        {
            get { return this._xp32; }
            set { this._xp32 = value; }
        }

        public bool xp48
        {
            get { return this._xp48; }
            set { this._xp48 = value; }
        }
        public bool tc16
        {
            get { return this._tc16; }
            set { this._tc16 = value; }
        }
        public bool tc24
        {
            get { return this._tc24; }
            set { this._tc24 = value; }
        }
        public bool tc32
        {
            get { return this._tc32; }
            set { this._tc32 = value; }
        }
        public bool tc48
        {
            get { return this._tc48; }
            set { this._tc48 = value; }
        }
    }

    /// <summary>
    /// This class manages an icon file (comprising more than one icon)
    /// </summary>
    public class CommonIconManager
    {
        /// <summary>
        /// This stream holds the icon data
        /// </summary>
        private static MemoryStream _iconStream = null;
        /// <summary>
        /// The icon header
        /// </summary>
        private IconHeader _iconHeader = null;
        /// <summary>
        /// This is a table of all the images that are in this icon
        /// </summary>
        private List<IconEntry> _iconImages = new List<IconEntry>();
        /// <summary>
        /// Holds a list of Icon structures that we've converted to Icon
        /// objects
        /// </summary>
        private List<ManagedIcon> _managedIcons = new List<ManagedIcon>();

        /// <summary>
        /// Opens the file read-only and passes it to the stream constructor, which reads it to the
        /// end and closes it, so the file is not held open after construction.
        /// </summary>
        public CommonIconManager(string fileName)
            : this(new FileStream(fileName, FileMode.Open, FileAccess.Read))
        {
        }
        /// <summary>
        /// Constructor
        /// </summary>
        /// <param name="resourceStream">The resource stream holding the icon data</param>
        public CommonIconManager(Stream resourceStream)
        {
            // The manager takes ownership of the stream: ReadIconStream closes it after copying
            // its contents.
            Initialise(resourceStream);
        }

        /// <summary>
        /// Reads the icon stream to _iconStream
        /// </summary>
        /// <param name="stream">The stream to read from</param>
        private void ReadIconStream(Stream stream)
        {
            // The buffer is one byte longer than the stream, and the single Read call asks for
            // exactly stream.Length bytes, so the last byte stays zero.
            byte[] data = new byte[stream.Length + 1];
            stream.Read(data, 0, (int)stream.Length);
            stream.Close();
            // The copy goes into the static field so the nested IconHeader and IconEntry
            // constructors can read from it; the seek puts the read position on the header's first
            // byte.
            _iconStream = new MemoryStream(data);
            _iconStream.Seek(0, SeekOrigin.Begin);
        }
        /// <summary>
        /// Initialises this manager from the specified stream
        /// </summary>
        /// <param name="stream">The stream containing the icon file</param>
        private void Initialise(Stream stream)
        {
            // Read and convert the icon stream into an array of bytes
            ReadIconStream(stream);
            // Create the icon header from the first six bytes of the array
            _iconHeader = new IconHeader();
            // Create an icon entry record for each icon in the file
            for (int index = 0; index < _iconHeader.Count; index++)
            {
                // Each IconEntry consumes the next 16 bytes at the stream's current position, so
                // entries must be created in this order, straight after the header has been read.
                _iconImages.Add(new IconEntry(index));
            }
            // Now build the icons that appear in the file and stick them into
            // our list of icon structures
            for (int index = 0; index < _iconImages.Count; index++)
            {
                ManagedIcon mIcon = new ManagedIcon();
                // The icon is built before the style is checked, so an entry that is later skipped
                // still goes through BuildIcon; Icon may also be null if the image could not be
                // loaded, and such an entry is still added when its style is recognised.
                mIcon.Icon = BuildIcon(index);
                // An entry whose width is not 16, 24, 32 or 48, such as a 64 or 256 pixel image,
                // has no style and is left out.
                try { mIcon.Style = ConvertIconEntryToStyle(index); }
                catch { continue; }
                _managedIcons.Add(mIcon);
            }
            // We're done, get rid of these so they can get garbage collected 
            _iconStream = null;
            // Once these are cleared, BuildIcon and ConvertIconEntryToStyle can no longer run;
            // only _managedIcons survives for the public methods.
            _iconHeader = null;
            _iconImages = null;
        }
        /// <summary>
        /// Builds one instance of a Windows .NET Framework Icon object from the array of the 
        /// data retrieved from the file. 
        /// </summary>
        private Icon BuildIcon(int index)
        {
            // Only a negative index is screened here; any other failure, such as an index past the
            // table or a failed read, is caught below and also yields null.
            if (index < 0)
            {
                return null;
            }
            try
            {
                IconEntry entry = _iconImages[index];
                // The buffer holds BytesInResource plus one byte, and the whole array, including
                // that trailing zero byte, is written after the directory entry.
                byte[] data = new byte[entry.BytesInResource + 1];
                MemoryStream stream = new MemoryStream();
                BinaryWriter writer = new BinaryWriter(stream);
                // Construct our Icon file header
                short imageCount = 1;                            // Constant. Always 1 from my experience.
                // 22 is the 6-byte header plus one 16-byte directory entry, so the image data in
                // the rebuilt file starts right after them.
                int offset = 6 + 16;                        // Constant. Always this length in a one-icon file.

                // The six header bytes and sixteen entry bytes below use the same field order and
                // widths that IconHeader and IconEntry read, with the image count set to 1 and the
                // data offset set to 22.
                writer.Write(_iconHeader.Reserved);
                writer.Write(_iconHeader.Type);
                writer.Write(imageCount);
                writer.Write(entry.Width);
                writer.Write(entry.Height);
                writer.Write(entry.ColorCount);
                writer.Write(entry.Reserved);
                writer.Write(entry.Planes);
                writer.Write(entry.BitCount);
                writer.Write(entry.BytesInResource);
                writer.Write(offset);
                // Copies this image's bytes from their position in the whole-file buffer; in the
                // new file they sit at the fixed offset written above.
                _iconStream.Seek(entry.ImageOffset, SeekOrigin.Begin);
                _iconStream.Read(data, 0, entry.BytesInResource);
                writer.Write(data);
                writer.Flush();
                // Rewinds so the Icon constructor reads the rebuilt file from its first byte.
                stream.Seek(0, SeekOrigin.Begin);
                Icon icon = null; try
                {
                    // Asks for the image at the entry's own width and height; if the constructor
                    // throws, icon stays null and null is returned.
                    icon = new Icon(stream, (int)entry.Width, (int)entry.Height);
                }
                catch { };
                // Closing the writer also closes the memory stream, which happens only after the
                // Icon has been created from it.
                writer.Close();
                return icon;
            }
            catch
            {

            }
            // Reached only when an exception escaped the outer try.
            return null;
        }

        /// <summary>
        /// Finds an exact match for the icon just by specifying a style but
        /// no fancy precedences.
        /// </summary>
        public Icon FindIcon(CommonIconStyle style)
        {
            // Linear scan in file order; where two icons share a style, the first one wins here,
            // unlike the dictionaries in the two-argument overload, which keep the last.
            for (int index = 0; index < _managedIcons.Count; index++)
            { 
                if (_managedIcons[index].Style == style)
                {
                    return _managedIcons[index].Icon;
                }
            }
            // Null when no kept icon has exactly this style; the two-argument overload relies on
            // this to move on to its fallbacks.
            return null;
        }
        /// <summary>
        /// Find the icon for the style and preference specified
        /// </summary>
        /// <param name="style">Specifies the style wanted</param>
        /// <param name="preference">The preference either TrueColour or XP</param>
        public Icon FindIcon(CommonIconStyle style, CommonIconManagerPreferredStyle preference)
        {
            // With no usable icons in the file, every request gets the Xp16 icon named "error"
            // from the local icon dictionary on CommonBase, which that class loads on first use.
            if (_managedIcons.Count == 0)
            {
                return CommonBase.Resources.GetIcon(CommonBase.IconLocalResources,"error", CommonIconStyle.Xp16);
            }
            // An exact style match always beats any preference.
            Icon ret = FindIcon(style);

            if (ret != null) { return ret; }
            // Where two entries in the file share a style, such as two 32-bpp 16-pixel images,
            // the later one is kept.
            Dictionary<string, Icon> TrueColours = new Dictionary<string, Icon>(4);
            // Keys are the width as text, so the searches below can walk the sizes list by
            // position and look each size up in either family.
            Dictionary<string, Icon> XpIcons = new Dictionary<string, Icon>(4);

            // Go through the icons we have and build a dictionary
            // based on their match for this style (both xp & tc)
            for (int index = 0; index < _managedIcons.Count; index++)
            {
                switch (_managedIcons[index].Style)
                {
                    case CommonIconStyle.TrueColour16:
                        TrueColours["16"] = _managedIcons[index].Icon;
                        break;
                    case CommonIconStyle.TrueColour24:
                        TrueColours["24"] = _managedIcons[index].Icon;
                        break;
                    case CommonIconStyle.TrueColour32:
                        TrueColours["32"] = _managedIcons[index].Icon;
                        break;
                    case CommonIconStyle.TrueColour48:
                        TrueColours["48"] = _managedIcons[index].Icon;
                        break;
                    case CommonIconStyle.Xp16:
                        XpIcons["16"] = _managedIcons[index].Icon;
                        break;
                    case CommonIconStyle.Xp24:
                        XpIcons["24"] = _managedIcons[index].Icon;
                        break;
                    case CommonIconStyle.Xp32:
                        XpIcons["32"] = _managedIcons[index].Icon;
                        break;
                    case CommonIconStyle.Xp48:
                        XpIcons["48"] = _managedIcons[index].Icon;
                        break;
                }
            }
            // Maps the requested style to its width key; a style outside these eight leaves the
            // key empty.
            string sizeCallFor = "";
            switch (style)
            {
                case CommonIconStyle.TrueColour16:
                case CommonIconStyle.Xp16:
                    sizeCallFor = "16"; break;
                case CommonIconStyle.TrueColour24:
                case CommonIconStyle.Xp24:
                    sizeCallFor = "24"; break;
                case CommonIconStyle.TrueColour32:
                case CommonIconStyle.Xp32:
                    sizeCallFor = "32"; break;
                case CommonIconStyle.TrueColour48:
                case CommonIconStyle.Xp48:
                    sizeCallFor = "48"; break;
            }
            // Records which colour family was asked for; it decides which family is tried first in
            // the Smaller, Larger and Any cases.
            string colourCallFor = "";
            switch (style)
            {
                case CommonIconStyle.TrueColour16:
                case CommonIconStyle.TrueColour24:
                case CommonIconStyle.TrueColour32:
                case CommonIconStyle.TrueColour48:
                    colourCallFor = "tc"; break;
                case CommonIconStyle.Xp16:
                case CommonIconStyle.Xp24:
                case CommonIconStyle.Xp32:
                case CommonIconStyle.Xp48:
                    colourCallFor = "xp"; break;
            }

            // Ordered from smallest to largest, so moving the index down means smaller and moving
            // it up means larger.
            List<string> sizes = new List<string>(4);
            sizes.Add("16");
            sizes.Add("24");
            sizes.Add("32");
            sizes.Add("48");

            // Position of the requested size, such as 2 for a 32-pixel request; an empty key gives
            // -1, so the smaller searches do nothing and the larger searches scan every size.
            int index2 = sizes.IndexOf(sizeCallFor);
            Icon opposingType = null;
            Icon correctType = null;

            switch (preference)
            {
                // Walks strictly smaller sizes, nearest first: for a 32 request it checks 24 and
                // then 16, and returns the first true colour icon it finds.
                case CommonIconManagerPreferredStyle.SmallerTrueColour:
                    for (int index = index2 - 1; index > -1; index--)
                    {
                        if (TrueColours.ContainsKey(sizes[index]))
                        {
                            return TrueColours[sizes[index]];
                        }
                    }
                    // Each one-directional search returns null when nothing matches, so callers
                    // that test for null fall through to their next option.
                    return null;
                // Walks strictly larger sizes, nearest first: for a 16 request it checks 24, then
                // 32, then 48.
                case CommonIconManagerPreferredStyle.LargerTrueColour:
                    for (int index = index2 + 1; index < sizes.Count; index++)
                    {
                        if (TrueColours.ContainsKey(sizes[index]))
                        {
                            return TrueColours[sizes[index]];
                        }
                    }
                    return null;
                case CommonIconManagerPreferredStyle.SmallerXp:
                    for (int index = index2 - 1; index > -1; index--)
                    {
                        if (XpIcons.ContainsKey(sizes[index]))
                        {
                            return XpIcons[sizes[index]];
                        }
                    }
                    return null;
                case CommonIconManagerPreferredStyle.LargerXp:
                    for (int index = index2 + 1; index < sizes.Count; index++)
                    {
                        if (XpIcons.ContainsKey(sizes[index]))
                        {
                            return XpIcons[sizes[index]];
                        }
                    }
                    return null;
                // correctType always holds an Xp candidate and opposingType a true colour
                // candidate, whatever family was requested; each recursive call first tries an
                // exact match at the same size, then smaller sizes in its own family.
                case CommonIconManagerPreferredStyle.Smaller:
                    switch (sizeCallFor)
                    {
                        case "16":
                            // There is nothing smaller than 16, so only exact same-size matches
                            // are tried; the requested style already failed above, so only the
                            // other family can match.
                            correctType = FindIcon(CommonIconStyle.Xp16);
                            opposingType = FindIcon(CommonIconStyle.TrueColour16);
                            break;
                        case "24":
                            correctType = FindIcon(CommonIconStyle.Xp24, CommonIconManagerPreferredStyle.SmallerXp);
                            opposingType = FindIcon(CommonIconStyle.TrueColour24, CommonIconManagerPreferredStyle.SmallerTrueColour);
                            break;
                        case "32":
                            correctType = FindIcon(CommonIconStyle.Xp32, CommonIconManagerPreferredStyle.SmallerXp);
                            opposingType = FindIcon(CommonIconStyle.TrueColour32, CommonIconManagerPreferredStyle.SmallerTrueColour);
                            break;
                        case "48":
                            correctType = FindIcon(CommonIconStyle.Xp48, CommonIconManagerPreferredStyle.SmallerXp);
                            opposingType = FindIcon(CommonIconStyle.TrueColour48, CommonIconManagerPreferredStyle.SmallerTrueColour);
                            break;
                    }                    
                    // Example: a file holding only Xp16 and TrueColour32 is asked for TrueColour24
                    // with Smaller; opposingType finds no true colour icon at 24 or 16 and is
                    // null, correctType finds Xp16, so Xp16 is returned.
                    if (colourCallFor == "xp")
                    {
                        // The style calls for an exact match, if there is one return it
                        if (correctType != null) { return correctType; }
                        if (opposingType != null) { return opposingType; }
                    }
                    else
                    {
                        // The style calls for an exact match, if there is one return it
                        if (opposingType != null) { return opposingType; }
                        if (correctType != null) { return correctType; }
                    }                    
                    // Neither family has anything at or below the requested size, so the error
                    // icon is returned rather than a larger one.
                    return CommonBase.Resources.GetIcon(CommonBase.IconLocalResources,"error", CommonIconStyle.Xp16);
                // Mirrors Smaller, looking at the requested size and then upward in each family.
                case CommonIconManagerPreferredStyle.Larger:
                    switch (sizeCallFor)
                    {
                        case "16":
                            correctType = FindIcon(CommonIconStyle.Xp16, CommonIconManagerPreferredStyle.LargerXp);
                            opposingType = FindIcon(CommonIconStyle.TrueColour16, CommonIconManagerPreferredStyle.LargerTrueColour);
                            break;
                        case "24":
                            correctType = FindIcon(CommonIconStyle.Xp24, CommonIconManagerPreferredStyle.LargerXp);
                            opposingType = FindIcon(CommonIconStyle.TrueColour24, CommonIconManagerPreferredStyle.LargerTrueColour);
                            break;
                        case "32":
                            correctType = FindIcon(CommonIconStyle.Xp32, CommonIconManagerPreferredStyle.LargerXp);
                            opposingType = FindIcon(CommonIconStyle.TrueColour32, CommonIconManagerPreferredStyle.LargerTrueColour);
                            break;
                        case "48":
                            // 48 is the largest size, so only exact same-size matches are tried
                            // here.
                            correctType = FindIcon(CommonIconStyle.Xp48);
                            opposingType = FindIcon(CommonIconStyle.TrueColour48);
                            break;
                    }
                    if (colourCallFor == "xp")
                    {
                        // The style calls for an exact match, if there is one return it
                        if (correctType != null) { return correctType; }
                        if (opposingType != null) { return opposingType; }
                    }
                    else
                    {
                        // The style calls for an exact match, if there is one return it
                        if (opposingType != null) { return opposingType; }
                        if (correctType != null) { return correctType; }
                    }                                        
                    return CommonBase.Resources.GetIcon(CommonBase.IconLocalResources,"error", CommonIconStyle.Xp16);
                // Any tries the preferred family in both directions before the other family and
                // never returns the error icon; if all four calls fail, it falls through to the
                // first kept icon.
                case CommonIconManagerPreferredStyle.Any:
                    // Look for the desire colour, otherwise look for the undesired but do not resize
                    if (colourCallFor == "xp")
                    {
                        // Each call searches larger sizes before smaller ones, so a file holding
                        // only Xp16 and Xp48 answers a request for Xp24 with Xp48.
                        switch (sizeCallFor)
                        {
                            case "16":
                                // Each call's preferred search yields null when nothing matches,
                                // so the later fallbacks in each case are tried in turn. The Xp
                                // style passed in only sets the size.
                                ret = FindIcon(CommonIconStyle.Xp16, CommonIconManagerPreferredStyle.LargerXp); if (ret != null) { return ret; }
                                ret = FindIcon(CommonIconStyle.Xp16, CommonIconManagerPreferredStyle.SmallerXp); if (ret != null) { return ret; }
                                ret = FindIcon(CommonIconStyle.Xp16, CommonIconManagerPreferredStyle.LargerTrueColour); if (ret != null) { return ret; }
                                ret = FindIcon(CommonIconStyle.Xp16, CommonIconManagerPreferredStyle.SmallerTrueColour); if (ret != null) { return ret; }
                                break;
                            case "24":
                                ret = FindIcon(CommonIconStyle.Xp24, CommonIconManagerPreferredStyle.LargerXp); if (ret != null) { return ret; }
                                ret = FindIcon(CommonIconStyle.Xp24, CommonIconManagerPreferredStyle.SmallerXp); if (ret != null) { return ret; }
                                ret = FindIcon(CommonIconStyle.Xp24, CommonIconManagerPreferredStyle.LargerTrueColour); if (ret != null) { return ret; }
                                ret = FindIcon(CommonIconStyle.Xp24, CommonIconManagerPreferredStyle.SmallerTrueColour); if (ret != null) { return ret; }
                                break;
                            case "32":
                                ret = FindIcon(CommonIconStyle.Xp32, CommonIconManagerPreferredStyle.LargerXp); if (ret != null) { return ret; }
                                ret = FindIcon(CommonIconStyle.Xp32, CommonIconManagerPreferredStyle.SmallerXp); if (ret != null) { return ret; }
                                ret = FindIcon(CommonIconStyle.Xp32, CommonIconManagerPreferredStyle.LargerTrueColour); if (ret != null) { return ret; }
                                ret = FindIcon(CommonIconStyle.Xp32, CommonIconManagerPreferredStyle.SmallerTrueColour); if (ret != null) { return ret; }
                                break;
                            case "48":
                                ret = FindIcon(CommonIconStyle.Xp48, CommonIconManagerPreferredStyle.LargerXp); if (ret != null) { return ret; }
                                ret = FindIcon(CommonIconStyle.Xp48, CommonIconManagerPreferredStyle.SmallerXp); if (ret != null) { return ret; }
                                ret = FindIcon(CommonIconStyle.Xp48, CommonIconManagerPreferredStyle.LargerTrueColour); if (ret != null) { return ret; }
                                ret = FindIcon(CommonIconStyle.Xp48, CommonIconManagerPreferredStyle.SmallerTrueColour); if (ret != null) { return ret; }
                                break;
                        }
                    }
                    else
                    {
                        switch (sizeCallFor)
                        {
                            case "16":
                                // Each call still begins with an exact match on the Xp style of
                                // the requested size, so here a same-size Xp icon comes before any
                                // other true colour size: TrueColour16 asked of a file with only
                                // Xp16 and TrueColour24 returns Xp16.
                                ret = FindIcon(CommonIconStyle.Xp16, CommonIconManagerPreferredStyle.LargerTrueColour); if (ret != null) { return ret; }
                                ret = FindIcon(CommonIconStyle.Xp16, CommonIconManagerPreferredStyle.SmallerTrueColour); if (ret != null) { return ret; }
                                ret = FindIcon(CommonIconStyle.Xp16, CommonIconManagerPreferredStyle.LargerXp); if (ret != null) { return ret; }
                                ret = FindIcon(CommonIconStyle.Xp16, CommonIconManagerPreferredStyle.SmallerXp); if (ret != null) { return ret; }
                                break;
                            case "24":
                                ret = FindIcon(CommonIconStyle.Xp24, CommonIconManagerPreferredStyle.LargerTrueColour); if (ret != null) { return ret; }
                                ret = FindIcon(CommonIconStyle.Xp24, CommonIconManagerPreferredStyle.SmallerTrueColour); if (ret != null) { return ret; }
                                ret = FindIcon(CommonIconStyle.Xp24, CommonIconManagerPreferredStyle.LargerXp); if (ret != null) { return ret; }
                                ret = FindIcon(CommonIconStyle.Xp24, CommonIconManagerPreferredStyle.SmallerXp); if (ret != null) { return ret; }
                                break;
                            case "32":
                                ret = FindIcon(CommonIconStyle.Xp32, CommonIconManagerPreferredStyle.LargerTrueColour); if (ret != null) { return ret; }
                                ret = FindIcon(CommonIconStyle.Xp32, CommonIconManagerPreferredStyle.SmallerTrueColour); if (ret != null) { return ret; }
                                ret = FindIcon(CommonIconStyle.Xp32, CommonIconManagerPreferredStyle.LargerXp); if (ret != null) { return ret; }
                                ret = FindIcon(CommonIconStyle.Xp32, CommonIconManagerPreferredStyle.SmallerXp); if (ret != null) { return ret; }
                                break;
                            case "48":
                                ret = FindIcon(CommonIconStyle.Xp48, CommonIconManagerPreferredStyle.LargerTrueColour); if (ret != null) { return ret; }
                                ret = FindIcon(CommonIconStyle.Xp48, CommonIconManagerPreferredStyle.SmallerTrueColour); if (ret != null) { return ret; }
                                ret = FindIcon(CommonIconStyle.Xp48, CommonIconManagerPreferredStyle.LargerXp); if (ret != null) { return ret; }
                                ret = FindIcon(CommonIconStyle.Xp48, CommonIconManagerPreferredStyle.SmallerXp); if (ret != null) { return ret; }
                                break;
                        }

                    }
                    // Reached when the Any searches all fail, when the style had no size key, or
                    // when the preference is not one handled above.
                    break;
            } // switch
            // Falls back to the first kept icon in file order, which may be null if its image
            // failed to load; the list cannot be empty here because that case returned earlier.
            return _managedIcons[0].Icon;
        }
        /// <summary>
        /// Assigns the style to an icon entry
        /// </summary>
        private CommonIconStyle ConvertIconEntryToStyle(int index)
        {
            // Classifies one directory entry: a 32-bit depth gives an Xp style, any other depth a
            // true colour style, and the width picks the size.
            IconEntry entry = _iconImages[index];
            if (entry.BitCount == 32)
            {
                switch (entry.Width)
                {
                    case 16: return CommonIconStyle.Xp16;
                    case 24: return CommonIconStyle.Xp24;
                    case 32: return CommonIconStyle.Xp32;
                    case 48: return CommonIconStyle.Xp48;
                }
            }
            else
            {
                switch (entry.Width)
                {
                    case 16: return CommonIconStyle.TrueColour16;
                    case 24: return CommonIconStyle.TrueColour24;
                    case 32: return CommonIconStyle.TrueColour32;
                    case 48: return CommonIconStyle.TrueColour48;
                }                
            }
            // Any other width throws, including 0, which the ICO format uses for 256 pixels;
            // Initialise catches this and leaves the entry out.
            throw new Exception("Invalid style '" + index.ToString() + "'");
        }

        /// <summary>
        /// Builds a fresh snapshot on each call from the kept icons; duplicate styles simply set
        /// the same flag again.
        /// </summary>
        public CommonIconDetail GetIconDetail()
        {
            CommonIconDetail iconDetail = new CommonIconDetail();

            for (int index = 0; index < _managedIcons.Count; index++)
            {
                switch (_managedIcons[index].Style)
                {
                    case CommonIconStyle.TrueColour16:
                        iconDetail.tc16 = true;
                        break;
                    case CommonIconStyle.TrueColour24:
                        iconDetail.tc24 = true;
                        break;
                    case CommonIconStyle.TrueColour32:
                        iconDetail.tc32 = true;
                        break;
                    case CommonIconStyle.TrueColour48:
                        iconDetail.tc48 = true;
                        break;
                    case CommonIconStyle.Xp16:
                        iconDetail.xp16 = true;
                        break;
                    case CommonIconStyle.Xp24:
                        iconDetail.xp24 = true;
                        break;
                    case CommonIconStyle.Xp32:
                        iconDetail.xp32 = true;
                        break;
                    case CommonIconStyle.Xp48:
                        iconDetail.xp48 = true;
                        break;
                }
            }
            return iconDetail;
        }

        /// <summary>
        /// Caches an icon structure and its style
        /// </summary>
        private class ManagedIcon
        {
            /// <summary>
            /// Icon is the standalone single-image icon built from one entry and may be null; Style
            /// is the style derived from that entry.
            /// </summary>
            public Icon Icon;
            public CommonIconStyle Style;
        }
        /// <summary>
        /// Caches details of a the icon header
        /// </summary>
        private class IconHeader
        {
            public Int16 Reserved;
            public Int16 Type;
            public Int16 Count;

            /// <summary>
            /// Reads the three 16-bit header fields, little-endian, from the shared stream at its
            /// current position, which must be the start of the file; Count then sets how many
            /// directory entries Initialise reads.
            /// </summary>
            public IconHeader()
            {
                BinaryReader br = new BinaryReader(_iconStream);
                Reserved = br.ReadInt16();
                Type = br.ReadInt16();
                Count = br.ReadInt16();
            }
        }

        /// <summary>
        /// Caches details of the icon entry
        /// </summary>
        private class IconEntry
        {
            /// <summary>
            /// Fields follow the order of one 16-byte ICO directory entry: four single bytes, two
            /// 16-bit values, then the image size and its byte offset in the file.
            /// </summary>
            public Byte Width;
            public Byte Height;
            public Byte ColorCount;
            public Byte Reserved;
            public Int16 Planes;
            public Int16 BitCount;
            public int BytesInResource;
            public int ImageOffset;

            /// <summary>
            /// The index argument is not used; the entry is read from wherever the shared stream
            /// currently points.
            /// </summary>
            public IconEntry(int index)
            {
                BinaryReader br = new BinaryReader(_iconStream);
                Width = br.ReadByte();
                Height = br.ReadByte();
                ColorCount = br.ReadByte();
                Reserved = br.ReadByte();
                Planes = br.ReadInt16();
                BitCount = br.ReadInt16();
                // BytesInResource and ImageOffset are what BuildIcon uses to copy this image's
                // data out of the whole-file buffer.
                BytesInResource = br.ReadInt32();
                ImageOffset = br.ReadInt32();
            }
        }
    }
}
