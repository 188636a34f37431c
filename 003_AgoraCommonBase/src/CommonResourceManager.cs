using System;
using System.Collections.Generic;
using System.Drawing;
using System.Reflection;
using System.IO;
using System.Windows.Forms; //ICO
namespace Agora.Common.Base
{
    /// <summary>
    /// Looks up embedded icon and text resources by case-insensitive suffix match on the manifest
    /// resource name, and builds dictionaries keyed by style prefix plus resource name.
    /// </summary>
    public class CommonResourceManager
    {

        /// <summary>
        ///<para>Returns an Icon of a resourceName. Resource Name may be the name of the resoure without the ".ICO" or may include that.</para>
        ///<para>Icon image name format is "[style]_[name].ico"</para>
        ///<para>If more than one match exists the largest image is always selected</para>
        /// </summary>
        public Icon GetIcon(String resourceName, CommonIconStyle style)
        {
            // GetCallingAssembly is taken here so the resource search runs in the caller's
            // assembly, not this library's.
            return GetIcon(resourceName, style, Assembly.GetCallingAssembly());
        }

        public Icon GetIcon(String resourceName, CommonIconStyle style, Assembly assembly)
        {
            // A null manager means no resource matched or the lookup threw; both come back as a
            // null icon.
            CommonIconManager cm = GetIconManager(resourceName, assembly);
            if (cm == null)
            {
                return null;
            }
            else
            {
                return cm.FindIcon(style);
            }


        }

        /// <summary>
        /// <para>Retrieves a specific icon from a dictionary of Icons</para>
        /// </summary>
        /// <param name="source"><para>The source Dictionary of Icons</para></param>
        /// <param name="nameWithPrefix">The icon name including the Icon style Prefix (eg. TC16_) and includeing the .ICO extension. Pass nameWithPrefix as upper case</param>
        public Icon GetIcon(Dictionary<String, Icon> source, String nameWithPrefix)
        {
            // The key is looked up upper case, so a lower-case ".ico" suffix is also stripped. A
            // missing key throws KeyNotFoundException rather than returning null.
            if (nameWithPrefix.ToUpper().EndsWith(".ICO")) nameWithPrefix = nameWithPrefix.Substring(0, nameWithPrefix.Length -4);
            return source[nameWithPrefix.ToUpper()];
        }

        public Icon GetIcon(Dictionary<String, Icon> source, String name, CommonIconStyle style)
        {
            // Unlike the overload above, the style prefix is joined straight onto the name with no
            // underscore, matching how AppendIconDictionary builds its keys.
            if (name.ToUpper().EndsWith(".ICO")) name = name.Substring(0, name.Length - 4);
            String iS;
            iS = ConvertIconStyleToPrefix(style);
            // ConvertIconStyleToPrefix returns "" for an unknown style, never null, so this check
            // does not catch it; an unknown style looks up the bare name instead.
            if (iS == null) return null;
            return source[(iS + name).ToUpper()];
        }


        /// <summary>
        ///<para>Returns an Icon of a resourceName from an icon collection resource. Resource Name may be the name of the resoure without the ".ICO" or may include that.</para>
        ///<para>Uses the Calling Assembly as the Assembly to extract the Embedded Resource from</para>
        ///<para>Icon image names are in the format "[style]_[name].ico"</para>
        ///<para>If more than one match exists the largest image is always selected</para>
        /// </summary>
        /// <param name="resourceName">The name of the .ICO file without the "[style]_" prefix and the ".ico" extension and a realtive path, this method handles the rest.</param>
        public CommonIconManager GetIconManager(String resourceName)
        {
            return GetIconManager(resourceName, Assembly.GetCallingAssembly());
        }

        /// <summary>
        ///<para>Returns an Icon of a resourceName from an icon collection resource. Resource Name may be the name of the resoure without the ".ICO" or may include that.</para>
        ///<para>Icon image names are in the format "[style]_[name].ico"</para>
        ///<para>If more than one match exists the largest image is always selected</para>
        /// </summary>
        /// <param name="resourceName">The name of the .ICO file without the "[style]_" prefix and the ".ico" extension and a realtive path, this method handles the rest.</param>
        /// <param name="assembly">The assembly containing the resource being fetched</param>
        public CommonIconManager GetIconManager(String resourceName, Assembly assembly)
        {
            try
            {
                // The ".ico" suffix is appended before upper-casing, so "Save" and "save.ICO" both
                // end up matching as "SAVE.ICO".
                if (!resourceName.ToUpper().EndsWith(".ICO")) resourceName = resourceName + ".ico";

                String[] resourceList = assembly.GetManifestResourceNames();
                resourceName = resourceName.ToUpper();

                //Try and find the Icon
                for (int r = 0; r < resourceList.Length; r++)
                {
                    // This is a suffix match on a dot boundary, so the first resource in manifest order wins.
                    // "SAVE.ICO" does not match "AUTOSAVE.ICO".
                    if (resourceList[r].ToUpper() == resourceName || resourceList[r].ToUpper().EndsWith("." + resourceName))
                    {
                        // The stream is handed to the manager and not disposed here.
                        return new CommonIconManager(assembly.GetManifestResourceStream(resourceList[r]));
                    }
                }
            }
            catch
            {
                //Swallow all errors and exceptions as this really doesn't matter - ey source abstraction dude ?
            }
            // Reached both when nothing matched and when any exception was swallowed, including a
            // null resourceName or assembly.
            return null;
        }



        /// <summary>
        ///<para>Returns all the text of an embedded Resource.</para>
        ///<para>Technique from http://www.codeproject.com/cs/resources/cexnet.asp </para>
        /// </summary>
        /// <param name="resourceName">The resource name. Do not include a RealtiveName pre/postfix</param>
        public String GetString(String resourceName)
        {
            try
            {
                // This must stay inside this method: moving it into a helper would make the
                // helper's caller this library itself.
                Assembly assembly = Assembly.GetCallingAssembly();
                String[] resourceList = assembly.GetManifestResourceNames();
                StreamReader sr;
                resourceName = resourceName.ToUpper();
                for (int r = 0; r < resourceList.Length; r++)
                {
                    if (resourceList[r].ToUpper().EndsWith(resourceName))
                    {
                        // The reader is never closed; the string is returned straight from
                        // ReadToEnd.
                        sr = new StreamReader(assembly.GetManifestResourceStream(resourceList[r]));
                        return sr.ReadToEnd();
                    }
                }
            }
            catch
            {
                //Swallow all errors and exceptions as this really doesn't matter - ey source abstraction dude ?
            }
            return null;
        }

        /// <summary>
        /// <para>Gets the names of Icon Dictionaries inside the assembly - does so without reading the actual Icons</para>
        /// </summary>
        /// <param name="assembly">The assembly to search</param>
        /// <returns>Returns a list of resource names</returns>
        public List<String> GetIconDictionaryNames(Assembly assembly)
        {
            List<String> list = new List<String>(40);
            try
            {
                String[] resourceList = assembly.GetManifestResourceNames();
                for (int r = 0; r < resourceList.Length; r++)
                {
                    if (resourceList[r].ToUpper().EndsWith(".ICO"))
                    {
                        // Names are not de-duplicated, so two resources with the same short name
                        // give two equal entries.
                        list.Add(GetResourceName(resourceList[r]));
                    }
                }
                // An exception part way through returns the partially filled list rather than
                // null.
                return list;
            }
            catch
            {
                //Swallow all errors and exceptions as this really doesn't matter - ey source abstraction dude ?
            }
            return list;

        }


        /// <summary>
        ///<para>Returns a dictionary where the key is the style prefix plus the resource (file) name and the value is an Icon.</para>
        ///<para>The Icon Dictionary contains as many icons as are available - based on their name.
        /// [style]_[key].ico
        ///</para>
        ///</summary>
        public Dictionary<String, Icon> GetIconDictionary(Assembly assembly)
        {
            try
            {
                
                String[] resourceList = assembly.GetManifestResourceNames();
                String key;
                Dictionary<String, Icon> list = new Dictionary<string, Icon>();
                CommonIconManager manager;
                for (int r = 0; r < resourceList.Length; r++)
                {
                    if (resourceList[r].ToUpper().EndsWith(".ICO"))
                    {
                        key = GetResourceName(resourceList[r]);
                        manager = new CommonIconManager(assembly.GetManifestResourceStream(resourceList[r]));
                        // Icons from earlier resources win: AppendIconDictionary never overwrites
                        // an existing key.
                        AppendIconDictionary(list, manager, key);
                    }
                }
                return list;

            }
            catch
            {
                //Swallow all errors and exceptions as this really doesn't matter - ey source abstraction dude ?
                return null;
            }

        }


        /// <summary>
        /// Adds one entry per style the manager can supply, keyed as upper-case prefix plus
        /// keyBase, for example "TC16" + "Save" gives "TC16SAVE". Existing keys are kept.
        /// </summary>
        public void AppendIconDictionary(Dictionary<String, Icon> target, CommonIconManager iconManager, String keyBase)
        {
            CommonIconStyle i;
            String s;
            Icon icon = null;
            // Casting 0..Count-1 assumes the style values are contiguous from 0, which
            // CommonIconStyle keeps (0 to 7).
            for (int t = 0; t < System.Enum.GetValues(typeof(CommonIconStyle)).Length; t++)
            {
                i = (CommonIconStyle)t;
                icon = null;
                icon = iconManager.FindIcon(i);
                if (icon != null)
                {
                    s = ConvertIconStyleToPrefix(i);
                    // An empty prefix means the style has no mapping, so it is skipped rather than
                    // stored under the bare name.
                    if (s != "" && target.ContainsKey((s + keyBase).ToUpper()) == false)
                    {
                        target.Add((s + keyBase).ToUpper(), icon);
                    }
                }
            }
        }

        /// <summary>
        /// <para>Appends (but does not replace) items to a dictionary of icons</para>
        /// </summary>
        public void AppendIconDictionary(Dictionary<String, Icon> target, String fileName, String keyBase)
        {
            CommonIconManager iconManager = new CommonIconManager(fileName);
            AppendIconDictionary(target, iconManager, keyBase);
        }
        
        /// <summary>
        /// <para>Appends (but does not replace) items to a dictionary of icons</para>
        /// </summary>
        public void AppendIconDictionary(Dictionary<String, Icon> target, Icon icon, String keyBase, CommonIconStyle iconStyle)
        {
            if (icon != null)
            {
                String iPrefix = ConvertIconStyleToPrefix(iconStyle);
                // An existing key is left alone, so the first icon added for a style and name
                // stays.
                if (iPrefix != "" && target.ContainsKey((iPrefix + keyBase).ToUpper()) == false)
                {
                    target.Add((iPrefix + keyBase).ToUpper(), icon);
                }
            }
        }



        /// <summary>
        /// <para>Private method to convert an Icon Styles to an correct, and short, Icon Style Prefix.</para>
        /// </summary>
        private String ConvertIconStyleToPrefix(CommonIconStyle style)
        {
            // The four-character prefixes are part of every dictionary key; changing one breaks
            // lookups of keys built before.
            switch (style)
            {
                case CommonIconStyle.TrueColour16:
                    return "TC16";
                case CommonIconStyle.TrueColour24:
                    return "TC24";
                case CommonIconStyle.TrueColour32:
                    return "TC32";
                case CommonIconStyle.TrueColour48:
                    return "TC48";
                case CommonIconStyle.Xp16:
                    return "XP16";
                case CommonIconStyle.Xp24:
                    return "XP24";
                case CommonIconStyle.Xp32:
                    return "XP32";
                case CommonIconStyle.Xp48:
                    return "XP48";
                default:
                    return "";
            }
        }

        /// <summary>
        /// Returns the second-last dot segment, for example "App.Icons.Save.ico" gives "Save". A
        /// name with no dot gives "".
        /// </summary>
        private String GetResourceName(String s)
        {
            String[] split = s.Split('.');
            if (split.Length > 1)
            {
                // Any namespace or folder part is dropped, so icons in different folders with the
                // same file name share one key.
                return split[split.Length - 2];
            }
            else
            {
                return "";
            }
        }

        public Dictionary<String, CommonIconDetail> GetIconDictionaryDetails(Assembly assembly)
        {
            Dictionary<String, CommonIconDetail> list = new Dictionary<string, CommonIconDetail>(40);
            CommonIconManager iconManager = null;
            try
            {
                String[] resourceList = assembly.GetManifestResourceNames();
                for (int r = 0; r < resourceList.Length; r++)
                {
                    if (resourceList[r].ToUpper().EndsWith(".ICO"))
                    {
                        iconManager = new CommonIconManager(assembly.GetManifestResourceStream(resourceList[r]));
                        // Add throws on a duplicate short name, and the catch then returns the
                        // entries gathered so far.
                        list.Add(GetResourceName(resourceList[r]), iconManager.GetIconDetail());
                    }
                }
                return list;
            }
            catch
            {
                //Swallow all errors and exceptions as this really doesn't matter - ey source abstraction dude ?
            }
            return list;

        }
    }
}
