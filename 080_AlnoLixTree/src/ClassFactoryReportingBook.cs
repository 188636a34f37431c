/*
 * Supplies the reporting-book tree with its data objects, collections and history containers
 * through one virtual creation method per type. Each method builds a new instance and returns it,
 * handing on the parent and read-only flag where the constructor takes them. A derived factory can
 * override any single method to return a subclass, and callers get the substituted type without
 * changing their own code.
 */
using System;
using System.Runtime.InteropServices;
using AlnoLix.Tools;
using AlnoLix.Tools.Log;
using AlnoLix.ServerAPI;
using AlnoLix.ServerAPI.Database;
using AlnoLix.ServerAPI.Tree;
using AlnoLix.ServerAPI.PropertyModel;
using AlnoLix.Tools.ErrorManagement;

namespace AlnoLix.Tree
{
	/// <summary>
	/// The methods keep no state of their own and share none, so they can be called in any order
	/// and any number of times, and each call yields a distinct object.
	/// </summary>
	public class ClassFactoryReportingBook
	{
			/// <summary>
			/// The constructor is protected internal, so only code in this assembly or a derived
			/// factory can create an instance.
			/// </summary>
			protected internal ClassFactoryReportingBook()
			{
			}

			/// <summary>
			/// The type identifier is accepted but not used, so every book comes back as the base
			/// ReportingBook whatever type is passed; an override can branch on it.
			/// </summary>
			protected internal virtual ReportingBook CreateReportingBook( DataCollectionBase Parent, System.Guid idIDReportingBookType, bool ReadOnly )
			{
				return new ReportingBook( Parent, ReadOnly );
			}
			/// <summary>
			/// Collections take a data object as parent, while single members take a collection,
			/// matching the tree's object-holds-collection-holds-object nesting.
			/// </summary>
			protected internal virtual ReportingBooks CreateReportingBooks( DataObjectBase Parent, bool ReadOnly )
			{
				return new ReportingBooks( Parent, ReadOnly );
			}

			/// <summary>
			/// History objects receive only their parent and no read-only flag.
			/// </summary>
			protected internal virtual ReportingBookHistory CreateReportingBookHistory( DataObjectBase Parent )
			{
				return new ReportingBookHistory( Parent );
			}
			/// <summary>
			/// History containers are built without a parent or flag.
			/// </summary>
			protected internal virtual ReportingBookHistories CreateReportingBookHistories()
			{
				return new ReportingBookHistories();
			}
			/// <summary>
			/// As with books, the folder type identifier is ignored here.
			/// </summary>
			protected internal virtual ReportingBookFolder CreateReportingBookFolder( DataCollectionBase Parent, System.Guid idIDReportingBookFolderType, bool ReadOnly )
			{
				return new ReportingBookFolder( Parent, ReadOnly );
			}
			protected internal virtual ReportingBookFolders CreateReportingBookFolders( DataObjectBase Parent, bool ReadOnly )
			{
				return new ReportingBookFolders( Parent, ReadOnly );
			}

			protected internal virtual ReportingBookFolderHistory CreateReportingBookFolderHistory( DataObjectBase Parent )
			{
				return new ReportingBookFolderHistory( Parent );
			}
			protected internal virtual ReportingBookFolderHistories CreateReportingBookFolderHistories()
			{
				return new ReportingBookFolderHistories();
			}
			/// <summary>
			/// The report type identifier is ignored in the same way; all reports are created as
			/// ReportingBookReport.
			/// </summary>
			protected internal virtual ReportingBookReport CreateReportingBookReport( DataCollectionBase Parent, System.Guid idIDReportingBookReportType, bool ReadOnly )
			{
				return new ReportingBookReport( Parent, ReadOnly );
			}
			protected internal virtual ReportingBookReports CreateReportingBookReports( DataObjectBase Parent, bool ReadOnly )
			{
				return new ReportingBookReports( Parent, ReadOnly );
			}

			protected internal virtual ReportingBookReportHistory CreateReportingBookReportHistory( DataObjectBase Parent )
			{
				return new ReportingBookReportHistory( Parent );
			}
			protected internal virtual ReportingBookReportHistories CreateReportingBookReportHistories()
			{
				return new ReportingBookReportHistories();
			}
			/// <summary>
			/// From here on, member creators take no type identifier at all, only the parent
			/// collection and read-only flag.
			/// </summary>
			protected internal virtual ReportingBookReportAction CreateReportingBookReportAction( DataCollectionBase Parent, bool ReadOnly )
			{
				return new ReportingBookReportAction( Parent, ReadOnly );
			}
			protected internal virtual ReportingBookReportActions CreateReportingBookReportActions( DataObjectBase Parent, bool ReadOnly )
			{
				return new ReportingBookReportActions( Parent, ReadOnly );
			}

			protected internal virtual ReportingBookReportActionHistory CreateReportingBookReportActionHistory( DataObjectBase Parent )
			{
				return new ReportingBookReportActionHistory( Parent );
			}
			protected internal virtual ReportingBookReportActionHistories CreateReportingBookReportActionHistories()
			{
				return new ReportingBookReportActionHistories();
			}
			protected internal virtual ReportingBookReportType CreateReportingBookReportType( DataCollectionBase Parent, bool ReadOnly )
			{
				return new ReportingBookReportType( Parent, ReadOnly );
			}
			protected internal virtual ReportingBookReportTypes CreateReportingBookReportTypes( DataObjectBase Parent, bool ReadOnly )
			{
				return new ReportingBookReportTypes( Parent, ReadOnly );
			}
			protected internal virtual ReportingBookType CreateReportingBookType( DataCollectionBase Parent, bool ReadOnly )
			{
				return new ReportingBookType( Parent, ReadOnly );
			}
			protected internal virtual ReportingBookTypes CreateReportingBookTypes( DataObjectBase Parent, bool ReadOnly )
			{
				return new ReportingBookTypes( Parent, ReadOnly );
			}
			/// <summary>
			/// A schedule is created from its parent collection and read-only flag alone.
			/// </summary>
			protected internal virtual ReportingSchedule CreateReportingSchedule( DataCollectionBase Parent, bool ReadOnly )
			{
				return new ReportingSchedule( Parent, ReadOnly );
			}

			protected internal virtual ReportingSchedules CreateReportingSchedules( DataObjectBase Parent, bool ReadOnly )
			{
				return new ReportingSchedules( Parent, ReadOnly );
			}

			protected internal virtual ReportingScheduleHistory CreateReportingScheduleHistory( DataObjectBase Parent )
			{
				return new ReportingScheduleHistory( Parent );
			}
			protected internal virtual ReportingScheduleHistories CreateReportingScheduleHistories()
			{
				return new ReportingScheduleHistories();
			}
			protected internal virtual ReportingScheduleActivity CreateReportingScheduleActivity( DataCollectionBase Parent, bool ReadOnly )
			{
				return new ReportingScheduleActivity( Parent, ReadOnly );
			}

			/// <summary>
			/// The plural spelling "Activitys" is part of the type name and must be kept as it is
			/// when overriding.
			/// </summary>
			protected internal virtual ReportingScheduleActivitys CreateReportingScheduleActivitys( DataObjectBase Parent, bool ReadOnly )
			{
				return new ReportingScheduleActivitys( Parent, ReadOnly );
			}

			protected internal virtual ReportingScheduleActivityHistory CreateReportingScheduleActivityHistory( DataObjectBase Parent )
			{
				return new ReportingScheduleActivityHistory( Parent );
			}
			protected internal virtual ReportingScheduleActivityHistories CreateReportingScheduleActivityHistories()
			{
				return new ReportingScheduleActivityHistories();
			}
			protected internal virtual ReportingScheduleDeliveryType CreateReportingScheduleDeliveryType( DataCollectionBase Parent, bool ReadOnly )
			{
				return new ReportingScheduleDeliveryType( Parent, ReadOnly );
			}
			protected internal virtual ReportingScheduleDeliveryTypes CreateReportingScheduleDeliveryTypes( DataObjectBase Parent, bool ReadOnly )
			{
				return new ReportingScheduleDeliveryTypes( Parent, ReadOnly );
			}
			protected internal virtual ReportingScheduleFormatType CreateReportingScheduleFormatType( DataCollectionBase Parent, bool ReadOnly )
			{
				return new ReportingScheduleFormatType( Parent, ReadOnly );
			}
			protected internal virtual ReportingScheduleFormatTypes CreateReportingScheduleFormatTypes( DataObjectBase Parent, bool ReadOnly )
			{
				return new ReportingScheduleFormatTypes( Parent, ReadOnly );
			}
			protected internal virtual ReportingScheduleResultType CreateReportingScheduleResultType( DataCollectionBase Parent, bool ReadOnly )
			{
				return new ReportingScheduleResultType( Parent, ReadOnly );
			}
			/// <summary>
			/// Every member is created the same way, so an override changes only the concrete type
			/// returned.
			/// </summary>
			protected internal virtual ReportingScheduleResultTypes CreateReportingScheduleResultTypes( DataObjectBase Parent, bool ReadOnly )
			{
				return new ReportingScheduleResultTypes( Parent, ReadOnly );
			}
		}
}
