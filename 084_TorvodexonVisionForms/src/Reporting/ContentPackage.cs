/*
 * Gathers the reports, styles, templates and folders chosen for a content package. Each Add method
 * funnels into one generic helper that skips null and anything already in its list, so every list
 * keeps first-added order without repeats.
 */
using System.Collections.Generic;
using Torvodex.Reporting.ObjectModel;
using Torvodex.Reporting.ObjectModel.onVision;

namespace Torvodex.onVision.Forms.Reporting
{
    /// <summary>
    /// The repository objects the content package wizard collects for export: reports, styles,
    /// templates and whole folders, each once.
    /// </summary>
    public class ContentPackage
    {
        private readonly List<IReportBase> reports = new List<IReportBase>();
        private readonly List<IReportStyle> styles = new List<IReportStyle>();
        private readonly List<IReportTemplate> templates = new List<IReportTemplate>();
        private readonly List<IFolder> folders = new List<IFolder>();

        /// <summary>
        /// The lists are handed out directly, so items added through these properties bypass the
        /// null and duplicate check in Add.
        /// </summary>
        public IList<IReportBase> Reports { get { return reports; } }
        public IList<IReportStyle> Styles { get { return styles; } }
        public IList<IReportTemplate> Templates { get { return templates; } }
        public IList<IFolder> Folders { get { return folders; } }

        public void AddReport(IReportBase report)
        {
            Add(reports, report);
        }

        public void AddStyle(IReportStyle style)
        {
            Add(styles, style);
        }

        public void AddTemplate(IReportTemplate template)
        {
            Add(templates, template);
        }

        public void AddFolder(IFolder folder)
        {
            Add(folders, folder);
        }

        /// <summary>
        /// Contains uses Equals, which is reference equality unless the item type overrides it;
        /// adding the same object twice keeps one entry at its first position.
        /// </summary>
        private static void Add<T>(List<T> list, T item) where T : class
        {
            if (item != null && !list.Contains(item))
                list.Add(item);
        }
    }
}
