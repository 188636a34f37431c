/*
 * Accumulates MDX text in one StringBuilder that every GenerateMDX call appends to.
 */
using System.Text;

namespace Torvodex.Reporting.DatabaseInterfaces.MdxGenerator
{
	public class MdxCommand
	{
		#region Properties
		public string Command
		{
			get { return _mdxCommand.ToString(); }
		}
		#endregion

		#region Public Methods
		public void Reset()
		{
			// Clears the text but keeps the allocated capacity for reuse.
			_mdxCommand.Length = 0;
		}

		public void Append<T>(T value)
		{
			_mdxCommand.Append(value);
		}
		#endregion

		readonly StringBuilder _mdxCommand = new StringBuilder();
	}
}
