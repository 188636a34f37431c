// Enums of the tree that the files use and that were missing; the members are those the files name.
namespace AlnoLix.Tree
{
	public enum EReportingFolderType
	{
		StandardFolder,
		PlainLocalFolder,
		TemplateFolder,
		StyleReportFolder
	}

	public enum EReportingBookReportType
	{
		Unknown
	}

	public enum EReportingBookType
	{
	}

	public enum EReportingReportType
	{
	}

	public enum EReportingScheduleDeliveryType
	{
	}

	public enum EReportingScriptLanguage
	{
	}

	public enum EReportingType
	{
		ReportCatalog,
		CosReportCatalog,
		OnVision,
		Excel,
		OfficePlus,
		ApplicationStudio
	}

	public enum ESettingAuthenticationLevel
	{
	}

	public enum ESettingDataType
	{
	}

	public enum ESettingType
	{
	}

	public enum ESsoPropertyDataType
	{
		Unknown
	}

	public enum EVisualFrameworkStatusBarItemType
	{
	}

	public enum EVisualFrameworkToolBarItemType
	{
		Unknown
	}
}
