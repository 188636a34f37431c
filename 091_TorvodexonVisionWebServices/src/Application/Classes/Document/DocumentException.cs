using System;

namespace Torvodex.onVision.WebServices.Application.Classes.Document
{
	/// <summary>
	/// A result document that does not have the expected form.
	/// </summary>
	public class DocumentException : Exception
	{
		public DocumentException(string message) : base(message)
		{
		}
	}
}
