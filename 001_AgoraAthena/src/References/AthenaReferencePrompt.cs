/*
 * Represents a formula's reference to the From or To value of a prompt identified by its code
 * name, read through an AthenaPromptProvider. Values are always read as strings from the prompt's
 * current value. AddReferences registers the owning cell on the prompt and listens for prompt
 * removal, which sets a #REF! error; RemoveReferences undoes both and clears the name and
 * provider. ToBinaryWriter writes the name, the From flag and the error flag in the order the
 * BinaryReader constructor reads them.
 */
using System;

using Agora.Athena.Datasources;

namespace Agora.Athena.References
{
	public class AthenaReferencePrompt:Agora.Common.Calculon.CalculationReference, AthenaReferenceHolder
	{
        private bool _isReferenceError;

        /// <summary>
        /// Selects CurrentValueFrom or CurrentValueTo when reading, and the .From or .To suffix
        /// when displaying.
        /// </summary>
        private bool _isFrom;

        private AthenaCell _sourceCell = null;
        private AthenaPromptProvider _promptProvider = null;
        private string _name = "";
        public AthenaReferencePrompt(string name, bool isFrom, AthenaPromptProvider promptProvider)
        {
            _promptProvider = promptProvider;
            _isFrom = isFrom;
            _name = name;
        }

        /// <summary>
        /// The field order must match ToBinaryWriter: name, then the From flag, then the error
        /// flag.
        /// </summary>
        internal AthenaReferencePrompt(System.IO.BinaryReader br, AthenaCell sourceCell, AthenaPromptProvider promptProvider)
        {
            _promptProvider = promptProvider;
            _sourceCell = sourceCell;
            _name = br.ReadString();
            _isFrom = br.ReadBoolean();
            _isReferenceError = br.ReadBoolean();

            _sourceCell.Sheet.PromptProvider.AthenaPromptRemoved+=new AthenaPromptRemovedHandler(PromptProvider_AthenaPromptRemoved);
        }

        public override string Display()
		{
            return Display(false);
		}

        public string Name
        {
            get
            {
                return _name;
            }
        }

        /// <summary>
        /// Index mode takes priority over the error check. For example, name Region with _isFrom
        /// false displays as Region.To.
        /// </summary>
        public string Display(bool ignoreReferenceError)
        {
            if (_indexMode == -1)
            {
                if (_isReferenceError && !ignoreReferenceError)
                {
                    return "#REF!";
                }

                if (_isFrom)
                {
                    return _name + ".From";
                }
                return _name + ".To";
            }
            else
            {
                return "\0" + _indexMode + "\0";
            }
        }

        public string Display(AthenaWorksheet sheet, bool ignoreReferenceError)
        {
            return Display(ignoreReferenceError);
        }

        /// <summary>
        /// The prompt value is always returned as a string, even though ReturnType reports
        /// Unknown.
        /// </summary>
        public override object ToValue()
        {
            return ToStringValue();
        }

        /// <summary>
        /// Looks the prompt up by name on every call instead of caching it.
        /// </summary>
        public override string ToStringValue()
        {
            if (_isFrom)
            {
                return _promptProvider.GetPrompt(_name).CurrentValueFrom;
            }
            return _promptProvider.GetPrompt(_name).CurrentValueTo;
        }

        public override Agora.Common.Calculon.Identities ReturnType
        {
            get
            {
                return Agora.Common.Calculon.Identities.Unknown;
            }
        }
        private int _indexMode = -1;
        public void SetIndexMode(int index)
        {
            _indexMode = index;
        }

        /// <summary>
        /// Any exception from looking up or unlinking the prompt is swallowed, so cleanup always
        /// goes on to the unsubscription. That step goes through _sourceCell.Sheet, so a source
        /// cell must be attached.
        /// </summary>
        public void RemoveReferences(AthenaCell cell)
        {
            try
            {
                _promptProvider.GetPrompt(_name).RemovePresedent(cell);
            }
            catch (Exception)
            {

            }
            _sourceCell.Sheet.PromptProvider.AthenaPromptRemoved -= new AthenaPromptRemovedHandler(PromptProvider_AthenaPromptRemoved);
            _sourceCell = null;
            _promptProvider = null;
            _name = "";
        }

        /// <summary>
        /// GetPrompt runs before the subscription, so a failed lookup leaves no handler attached
        /// but _sourceCell already set.
        /// </summary>
        public void AddReferences(AthenaCell cell)
        {
            _sourceCell = cell;
            _promptProvider.GetPrompt(_name).AddPresedent(cell);
            _sourceCell.Sheet.PromptProvider.AthenaPromptRemoved += new AthenaPromptRemovedHandler(PromptProvider_AthenaPromptRemoved);
        }

        /// <summary>
        /// Matches the removed prompt's Code against the stored name with exact, case-sensitive
        /// equality.
        /// </summary>
        void PromptProvider_AthenaPromptRemoved(AthenaPrompt prompt)
        {
            if (prompt.Code == _name)
            {
                _isReferenceError = true;
                _sourceCell.SetHasReferenceError();
            }
        }

		/// <summary>
		/// Has no effect, because prompts have no position to shift.
		/// </summary>
		public void SetRelativeMode(int sourceRow, int sourceColumn, int row, int column)
		{
		}

        public void ClearRelativeMode()
        {
        }

        public AthenaReferenceTypes ReferenceType
        {
            get
            {
                return AthenaReferenceTypes.Prompt;
            }
        }

        public void ToBinaryWriter(System.IO.BinaryWriter bw)
        {
            bw.Write(_name);
            bw.Write(_isFrom);
            bw.Write(_isReferenceError);
        }

        public override bool IgnoreHiddenValues
        {
            get
            {
                //PROMPT ARE ALWAYS SHOWING THEIR FULL VALUE
                return false;
            }
            set
            {
            }
        }
    }
}
