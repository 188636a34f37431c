namespace Agora.Common.Spread.Results
{
    /// <summary>
    /// Holds either per-page row and column counts or an error.
    /// </summary>
    public class HTMLPagingResult : SpreadResult
    {
        private int _pagedRowCount;
        private int _pagedColumnCount;

        public HTMLPagingResult():base() { }

        public HTMLPagingResult(System.Exception e) : base(e) { }

        /// <summary>
        /// coming from a report, we should jsut copy its own error message and stack trace.
        /// </summary>
        public HTMLPagingResult(string errorMessage, string stackTrace) : base (errorMessage, stackTrace) { }

        /// <summary>
        /// Success path: no error goes to the base. The error constructors leave both counts at
        /// zero.
        /// </summary>
        public HTMLPagingResult(int pagedRowCount, int pagedColumnCount)
        {
            _pagedColumnCount = pagedColumnCount;
            _pagedRowCount = pagedRowCount;
        }

        public int PagedRowCount { get { return _pagedRowCount; } }
        public int PageColumnCount { get { return _pagedColumnCount; } }

    }
}
