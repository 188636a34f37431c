using Torvodex.Reporting.Common;
internal class ReportImportPasteHandler:IImportCallback
    {
        //calback interface IImportCallback

        /// <summary>
        /// gets the action frm user for reports import, glossaries import and datadfinitions import
        /// </summary>
        /// <param name="data">information object imported</param>
        /// <returns> ImportAction</returns>
        public virtual ImportAction ImportingObject(ImportedObjectInformation data)
        {
            // Every imported report, glossary or data definition is overwritten without asking the
            // user; data is not inspected.
            return ImportAction.Overwrite;
        }

    }
