/*
 * Shared pieces of the reporting controls. One image list of 512 blank 16×16 slots is indexed by
 * tool strips and menus through the Images values. A per-form registry store restores a form's
 * size at load and saves it at close. The rest are the event arguments and enums that a member
 * browser and its search bar pass around.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.Win32;

namespace Torvodex.Reporting.Controls
{
    /// <summary>Indexes of the reporting images in ImageManager's image list.</summary>
    public enum Images
    {
        /// <summary>
        /// Values are indexes into ImageManager's list; every one must stay below its 512 slots.
        /// </summary>
        Level = 187,
        AllLevel = 188,
        Level1 = 191,
        Level2 = 192,
        Level3 = 193,
        Level4 = 194,
        Level5 = 195,
        Report = 34,
        ReportLink = 35,
        CubeSnapshot = 36,
        AddReport = 40,
        Delete = 41,
        ArrowUp = 42,
        ArrowDown = 43,
        ArrowRight = 44,
        ArrowLeft = 45,
        DeliveryReport = 46,
        ControlsSingleChoiceSelected = 47,
        DialogCancel = 48,
        Open = 49,
        Preview = 50,
        Refresh = 51,
        Properties = 52
    }

    /// <summary>The image list the reporting controls and their toolbars share.</summary>
    public sealed class ImageManager
    {
        /// <summary>
        /// Every slot holds a blank, so an ImageIndex below this count never falls outside the
        /// list.
        /// </summary>
        private const int ImageCount = 512;
        /// <summary>
        /// Built once, when the type is first used; all callers share this instance and its list.
        /// </summary>
        private static readonly ImageManager singleton = new ImageManager();
        private readonly ImageList imageList = new ImageList();

        private ImageManager()
        {
            imageList.ImageSize = new Size(16, 16);
            imageList.ColorDepth = ColorDepth.Depth32Bit;
            Bitmap blank = new Bitmap(16, 16);
            for (int i = 0; i < ImageCount; i++)
            {
                // The same blank bitmap is added to each slot.
                imageList.Images.Add(blank);
            }
        }

        public static ImageManager Singleton
        {
            get { return singleton; }
        }

        public ImageList ImageList
        {
            get { return imageList; }
        }
    }

    /// <summary>Gives tool strips the shared image list, so their items can use image indexes.</summary>
    public static class ToolStripImageListAssigner
    {
        public static void AssignImageListSingleton(ToolStrip toolStrip)
        {
            // A null strip is ignored.
            if (toolStrip != null)
            {
                toolStrip.ImageList = ImageManager.Singleton.ImageList;
            }
        }
    }

    /// <summary>Keeps a form's position and size under a registry key between sessions.</summary>
    public sealed class FormsManager
    {
        private readonly Form form;
        private readonly string registryKey;

        public FormsManager(Form form, string registryRoot)
        {
            this.form = form;
            // One key per form type. For example, root "Root" and a form of type MainForm give
            // "Root\Forms\MainForm"; two forms of the same type share that key.
            this.registryKey = registryRoot + @"\Forms\" + form.GetType().Name;
            // The handlers stay attached for the form's life: restore runs on Load, save on
            // FormClosed.
            form.Load += OnLoad;
            form.FormClosed += OnClosed;
        }

        private void OnLoad(object sender, EventArgs e)
        {
            using (RegistryKey key = Registry.CurrentUser.OpenSubKey(registryKey))
            {
                if (key == null)
                {
                    // Nothing has been saved yet, so the form keeps its designed size.
                    return;
                }
                object width = key.GetValue("Width");
                object height = key.GetValue("Height");
                // Size is applied only when both values are present and read back as int, which
                // DWORD values are.
                if (width is int && height is int)
                {
                    form.Size = new Size((int)width, (int)height);
                }
            }
        }

        private void OnClosed(object sender, FormClosedEventArgs e)
        {
            // CreateSubKey opens the key or creates it, so the first close writes it.
            using (RegistryKey key = Registry.CurrentUser.CreateSubKey(registryKey))
            {
                // Stored as DWORD so that OnLoad reads them back as int.
                key.SetValue("Width", form.Width, RegistryValueKind.DWord);
                key.SetValue("Height", form.Height, RegistryValueKind.DWord);
            }
        }
    }

    /// <summary>A control a member browser shows above its list (e.g. the search bar).</summary>
    public interface ICustomControl
    {
        Control Control { get; }
    }

    /// <summary>Asks for the context-menu items of a node.</summary>
    public class NodeContextMenuRequestedEventArgs : EventArgs
    {
        public NodeContextMenuRequestedEventArgs(object node)
        {
            Node = node;
        }

        public object Node { get; private set; }

        /// <summary>
        /// A handler fills this; if it is left null, the browser shows no menu.
        /// </summary>
        public IEnumerator<ToolStripItem> MenuItems { get; set; }
    }

    /// <summary>The search operations of a search bar.</summary>
    public enum FindOperation
    {
        Find,
        FindAll,
        FindNext,
        FindPrevious,
        Discard
    }

    public class FindOperationEventArgs : EventArgs
    {
        public FindOperationEventArgs(FindOperation operation)
        {
            Operation = operation;
        }

        public FindOperation Operation { get; private set; }
    }

    /// <summary>Where a member browser shows its custom nodes.</summary>
    public enum CustomNodesPosition
    {
        Top,
        Bottom,
        Both
    }
}
