using System;
using System.Collections.Generic;

namespace Torvodex.Reporting.DatabaseObjectModel
{
    /// <summary>The current member of a reader under the names of its schema columns, and closing it.</summary>
    public static class MemberDataReaderColumns
    {
        extension(IMemberDataReader reader)
        {
            public string MEMBER_CAPTION
            {
                get { return reader.Current.Caption; }
            }

            public string MEMBER_UNIQUE_NAME
            {
                get { return reader.Current.UniqueName; }
            }

            /// <summary>The values of the current member: unique name, caption, parent's unique name.</summary>
            public IEnumerable<string> Columns
            {
                get { return new[] { reader.Current.UniqueName, reader.Current.Caption, reader.Current.ParentUniqueName }; }
            }

            /// <summary>Ends reading (releases the reader where it holds resources).</summary>
            public void Close()
            {
                IDisposable disposable = reader as IDisposable;
                if (disposable != null)
                {
                    disposable.Dispose();
                }
            }
        }
    }
}
