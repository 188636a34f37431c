/*
 * Plain data holder for a project language; ID is settable only inside its assembly.
 */
using System;

public class CosProjectLanguage
{
	public Guid ID { get; internal set; }

	public string Culture { get; set; }
	public string Description { get; set; }
	public string Name { get; set; }
}
