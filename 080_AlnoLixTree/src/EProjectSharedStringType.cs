/*
 * Kinds of shared project string, such as report, folder, POV, book and schedule names. Unknown is
 * value zero and the default.
 */
namespace AlnoLix.Tree
{
	public enum EProjectSharedStringType
	{
		[EnumMetaIdentification("D995FD01-757F-44B4-AD0F-FBA2D973EE55")]
		Unknown ,
		[EnumMetaIdentification("B751F37B-A4FD-490A-86FA-12FCC48A65BA")]
		Reportname ,
		[EnumMetaIdentification("CE625EFD-D58B-4ADC-A818-18049343F871")]
		Foldername ,
		[EnumMetaIdentification("F5E8D3EB-6AC9-4600-A651-5AEB61312F5C")]
		POVname ,
		[EnumMetaIdentification("01B8C6F6-AAF9-45DA-B35C-E369EB25D760")]
		VisualFrameworkString ,
		[EnumMetaIdentification("EB6E1709-16B9-4799-A84C-6B4B3DE9EAC6")]
		BookFolderName ,
		[EnumMetaIdentification("7DCE17A1-BD56-43AB-B633-4D14A3B24AFD")]
		BookName ,
		[EnumMetaIdentification("F18D0336-1FBB-4CFA-A29B-CC405ABA9D13")]
		ScheduleName ,
		/// <summary>
		/// ObjectDescription is value eight. BaseString, value nine, is the one member declared
		/// without an EnumMetaIdentification attribute.
		/// </summary>
		[EnumMetaIdentification("7BA2856E-C4EB-4CFE-8483-02060888E2B8")]
		ObjectDescription ,
		/// <summary>A string of the base string table (new strings of the string table dialog).</summary>
		BaseString ,
	}
}
