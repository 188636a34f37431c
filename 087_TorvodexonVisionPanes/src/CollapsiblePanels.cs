/*
 * Stacks title-bar panels vertically in a container and shares the container's height among the
 * expanded ones. Clicking a CollapsiblePanel's title label toggles its PanelExpandState, restyles
 * the title and raises PanelExpandStateChanged. The container subscribes to that event for each
 * panel added, applies AutoCollapse, and recomputes all bounds in UpdatePanelPositions. That
 * method also runs on resize and when a panel is added. The arranging flag stops the container's
 * own state changes from re-entering its handler, and AllowLayoutChanges switches both handling
 * and layout off.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;

namespace Torvodex.Reporting.CollapsiblePanels
{
    public enum PanelExpandState { Expanded, Collapsed }
    public enum PanelType { Primary, Secondary }
    public enum PanelCheckState { Checked, Unchecked }

    /// <summary>
    /// A panel with a title bar that expands and collapses its content. A click on the title
    /// toggles it and activates it (PanelActivated); an expanded panel takes the share of its
    /// container's height given by RelativeSizeToParent.
    /// </summary>
    public class CollapsiblePanel : Panel
    {
        /// <summary>
        /// Height of the title bar, which is also a panel's whole height when collapsed.
        /// </summary>
        private const int TitleHeight = 20;
        private readonly Label title;
        private PanelExpandState expandState = PanelExpandState.Expanded;
        private bool active;

        public CollapsiblePanel()
        {
            title = new Label();
            title.Dock = DockStyle.Top;
            title.Height = TitleHeight;
            title.TextAlign = ContentAlignment.MiddleLeft;
            title.ImageAlign = ContentAlignment.MiddleLeft;
            title.Click += Title_Click;
            Controls.Add(title);
            RelativeSizeToParent = 1.0;
            // Gives the title label the panel's font before the first UpdateTitle applies its
            // style.
            TitleFont = Font;
            UpdateTitle();
        }

        public event EventHandler PanelActivated;
        public event EventHandler PanelExpandStateChanged;

        public Color BorderColor { get; set; }
        public PanelType PanelType { get; set; }
        public PanelCheckState PanelCheckState { get; set; }
        public bool Resizable { get; set; }
        public Color TitleCollapsedBackgroundStartColour { get; set; }
        public Color TitleCollapsedBackgroundEndColour { get; set; }
        public Color TitleCollapsedTextColour { get; set; }
        public Color TitleExpandedBackgroundStartColour { get; set; }
        public Color TitleExpandedBackgroundEndColour { get; set; }
        public Color TitleExpandedTextColour { get; set; }
        public Font TitleFont { get { return title.Font; } set { title.Font = value; } }
        public int MinimalPanelHeight { get; set; }
        public bool ShowCheckBox { get; set; }
        public bool UseExpandCollapseHeader { get; set; }
        public int[] ImagesExpandCollapse { get; set; }
        public ImageList TitleImageList { get { return title.ImageList; } set { title.ImageList = value; } }
        public int TitleImageIndex { get { return title.ImageIndex; } set { title.ImageIndex = value; } }
        /// <summary>
        /// The setter puts six spaces before the text, and the getter returns them with it.
        /// </summary>
        public string TitleText { get { return title.Text; } set { title.Text = "      " + value; } }

        /// <summary>The share (0..1) of the container's height the panel takes when expanded.</summary>
        public double RelativeSizeToParent { get; set; }

        public int CollapsedHeight { get { return TitleHeight; } }

        public PanelExpandState PanelExpandState
        {
            get { return expandState; }
            set
            {
                // Only a real change restyles the title and raises PanelExpandStateChanged, so
                // setting the current state again does nothing.
                if (expandState != value)
                {
                    expandState = value;
                    UpdateTitle();
                    if (PanelExpandStateChanged != null)
                    {
                        PanelExpandStateChanged(this, EventArgs.Empty);
                    }
                }
            }
        }

        public bool Active
        {
            get { return active; }
            set
            {
                // An active panel's title is drawn bold, and every set restyles it.
                active = value;
                UpdateTitle();
            }
        }

        private void Title_Click(object sender, EventArgs e)
        {
            // Toggles first, so PanelExpandStateChanged (and the container's layout) runs before
            // PanelActivated.
            PanelExpandState = expandState == PanelExpandState.Expanded ? PanelExpandState.Collapsed : PanelExpandState.Expanded;
            if (PanelActivated != null)
            {
                PanelActivated(this, EventArgs.Empty);
            }
        }

        private void UpdateTitle()
        {
            bool expanded = expandState == PanelExpandState.Expanded;
            title.BackColor = expanded ? TitleExpandedBackgroundStartColour : TitleCollapsedBackgroundStartColour;
            title.ForeColor = expanded ? TitleExpandedTextColour : TitleCollapsedTextColour;
            // Builds a new font from the current title font: bold when active, regular otherwise.
            // Colours come from the start colours of the current state.
            title.Font = new Font(TitleFont ?? Font, active ? FontStyle.Bold : FontStyle.Regular);
        }
    }

    /// <summary>
    /// Stacks its collapsible panels from the top. Expanded panels share the client height in
    /// proportion to their RelativeSizeToParent; with AutoCollapse, expanding one collapses the
    /// others; when all are collapsed, ActionOnAllCollapsed may expand the top one.
    /// </summary>
    public class CollapsiblePanelContainer : Panel
    {
        public enum ActionOnAllCollapsedType { None, ExpandTop }

        /// <summary>
        /// When false, neither state changes nor resizes move any panel.
        /// </summary>
        private bool allowLayoutChanges = true;
        /// <summary>
        /// True while the container changes panel states itself, so their change events are
        /// ignored.
        /// </summary>
        private bool arranging;

        public bool AutoCollapse { get; set; }
        public ActionOnAllCollapsedType ActionOnAllCollapsed { get; set; }
        public int PanelSpacing { get; set; }
        public bool MaximizePanelsOnExpand { get; set; }
        public bool ResizeProportionalToCurrentSize { get; set; }
        public bool UseTotalClientAreaToDisplayPanels { get; set; }

        public bool AllowLayoutChanges
        {
            get { return allowLayoutChanges; }
            set { allowLayoutChanges = value; }
        }

        /// <summary>
        /// Builds a new list on each call, in Controls order, and skips controls that are not
        /// collapsible panels.
        /// </summary>
        public IList<CollapsiblePanel> Panels
        {
            get
            {
                List<CollapsiblePanel> panels = new List<CollapsiblePanel>();
                foreach (Control control in Controls)
                {
                    if (control is CollapsiblePanel)
                    {
                        panels.Add((CollapsiblePanel)control);
                    }
                }
                return panels;
            }
        }

        protected override void OnControlAdded(ControlEventArgs e)
        {
            base.OnControlAdded(e);
            CollapsiblePanel panel = e.Control as CollapsiblePanel;
            if (panel != null)
            {
                // Subscribing here is what lets the container react to a panel's clicks.
                panel.PanelExpandStateChanged += Panel_PanelExpandStateChanged;
                UpdatePanelPositions();
            }
        }

        protected override void OnResize(EventArgs eventargs)
        {
            base.OnResize(eventargs);
            UpdatePanelPositions();
        }

        private void Panel_PanelExpandStateChanged(object sender, EventArgs e)
        {
            // Under AutoCollapse, collapsing the other panels raises this handler again for each
            // one. The flag makes those calls return, so layout runs once, after the loop.
            if (!allowLayoutChanges || arranging)
            {
                return;
            }
            arranging = true;
            try
            {
                CollapsiblePanel changed = (CollapsiblePanel)sender;
                // Collapsing a panel leaves the others as they are, even with AutoCollapse.
                if (AutoCollapse && changed.PanelExpandState == PanelExpandState.Expanded)
                {
                    foreach (CollapsiblePanel panel in Panels)
                    {
                        if (panel != changed)
                        {
                            panel.PanelExpandState = PanelExpandState.Collapsed;
                        }
                    }
                }
            }
            finally
            {
                arranging = false;
            }
            UpdatePanelPositions();
        }

        /// <summary>
        /// Sums the spacing of every panel plus the title height of each collapsed panel as fixed
        /// height, and divides the rest among expanded panels by share. For example, with a client
        /// height of 200, no spacing, A expanded with share 0.5, B expanded with share 0 (counted
        /// as 1.0) and C collapsed: fixed is 20, free is 180 and shares is 1.5. That gives A 60, B
        /// 120 and C 20.
        /// </summary>
        public void UpdatePanelPositions()
        {
            if (!allowLayoutChanges)
            {
                return;
            }
            IList<CollapsiblePanel> panels = Panels;
            if (panels.Count == 0)
            {
                return;
            }
            bool anyExpanded = false;
            double shares = 0;
            int fixedHeight = 0;
            foreach (CollapsiblePanel panel in panels)
            {
                fixedHeight += PanelSpacing;
                if (panel.PanelExpandState == PanelExpandState.Expanded)
                {
                    anyExpanded = true;
                    shares += panel.RelativeSizeToParent > 0 ? panel.RelativeSizeToParent : 1.0;
                }
                else
                {
                    fixedHeight += panel.CollapsedHeight;
                }
            }
            // When every panel is collapsed and ExpandTop is set, the top panel is expanded under
            // the arranging flag so the handler ignores it. A single recursive layout then finds
            // one expanded panel. Without ExpandTop, all panels are stacked at title height.
            if (!anyExpanded && ActionOnAllCollapsed == ActionOnAllCollapsedType.ExpandTop)
            {
                arranging = true;
                panels[0].PanelExpandState = PanelExpandState.Expanded;
                arranging = false;
                UpdatePanelPositions();
                return;
            }
            // Clamped at zero, so a container shorter than the fixed height gives expanded panels
            // their MinimalPanelHeight.
            int free = Math.Max(0, ClientSize.Height - fixedHeight);
            int top = 0;
            // The first added panel stands on top.
            for (int i = 0; i < panels.Count; i++)
            {
                CollapsiblePanel panel = panels[i];
                int height = panel.CollapsedHeight;
                if (panel.PanelExpandState == PanelExpandState.Expanded)
                {
                    double share = panel.RelativeSizeToParent > 0 ? panel.RelativeSizeToParent : 1.0;
                    // The cast truncates, so pixels lost to rounding stay unused at the bottom.
                    // MinimalPanelHeight can make the stack taller than the client area.
                    height = Math.Max(panel.MinimalPanelHeight, (int)(free * share / shares));
                }
                // Every panel spans the full client width; spacing follows each panel, the last
                // one included, matching the spacing counted per panel above.
                panel.SetBounds(0, top, ClientSize.Width, height);
                top += height + PanelSpacing;
            }
        }
    }
}
