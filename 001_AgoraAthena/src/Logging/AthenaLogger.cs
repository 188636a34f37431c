/*
 * Keeps log entries in a list in the order they were added, with count, indexed read, add, clear
 * and remove by index. An index outside 0..Count-1 raises the list's ArgumentOutOfRangeException.
 */
using System.Collections.Generic;

namespace Agora.Athena.Logging
{
    public class AthenaLogger
    {
        List<AthenaLog> _logs = new List<AthenaLog>();

        public int Count
        {
            get
            {
                return _logs.Count;
            }
        }

        public void Add(AthenaLog log)
        {
            _logs.Add(log);
        }

        public AthenaLog this[int index]
        {
            get
            {
                return _logs[index];
            }
        }

        public void Clear()
        {
            _logs.Clear();
        }

        /// <summary>
        /// Later entries shift down by one, so any index held before the removal now points one
        /// entry further on.
        /// </summary>
        public void Remove(int index)
        {
            _logs.RemoveAt(index);
        }

    }


}
