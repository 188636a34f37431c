/*
 * Presents an array of boolean option flags as a set of localized properties for the .NET
 * component model, so that a consumer asking this object for its properties gets one entry per
 * recognized flag index. setOptions must run first. It supplies the flag array and the profile
 * whose culture object translates message keys. On the first request, GetProperties walks the
 * array indices once. It turns each mapped index into a ProfileApplicationOptionsDescriptor that
 * carries the index, a translated text and a block string, then caches the collection. Unmapped
 * indices are skipped. The other ICustomTypeDescriptor members defer to TypeDescriptor's
 * reflection-based defaults, and GetPropertyOwner names this instance as the owner.
 */
using System;
using Agora.Setup.GlobalisedProperty;
using System.Windows.Forms;
using System.Drawing.Design;
using System.ComponentModel;
using System.Resources;

namespace Agora.Setup.ProfileWrapper
{
	/// <summary>
	/// Implements ICustomTypeDescriptor so that component-model consumers ask this object, rather
	/// than plain reflection, for its property list. The fields set by setOptions are read by both
	/// GetProperties overloads. The collection they build is then kept in _properties for the life
	/// of the instance.
	/// </summary>
	class ProfileApplicationOptionsTypeDescriptor : ICustomTypeDescriptor
	{
		/// <summary>
		/// Cache of the built collection. It stays null until the first call of either
		/// GetProperties overload. After that, both overloads return this same instance without
		/// rebuilding it, even if setOptions is called again with a different array or profile.
		/// </summary>
		PropertyDescriptorCollection _properties = null;
		/// <summary>
		/// Profile whose oCulture.TransMes supplies the text of every entry. It must be set before
		/// properties are first requested, because the build dereferences it once for each mapped
		/// index it reaches.
		/// </summary>
		UserProfile _prof = null;
		/// <summary>
		/// Only the length of this array is used when building. It bounds the index loop: with a
		/// length of 100, indices 105 and up are never reached and get no entry, while a length of
		/// 140 or more reaches every mapped index, the highest being 139.
		/// </summary>
		bool[] _options= null ;
		/// <summary>
		/// Stores the caller's array and profile references; an array assignment does not copy, so
		/// later element changes by the caller are visible through _options. It does not reset
		/// _properties, so a call made after the first GetProperties leaves the earlier entries in
		/// place.
		/// </summary>
		public void setOptions (bool[] options,UserProfile prof) {
			_options = options;
			_prof = prof;
		}
		/// <summary>
		/// Passes true as the noCustomTypeDesc argument, as do the other pass-through members
		/// below. TypeDescriptor therefore answers from reflection over this class instead of
		/// calling back into this ICustomTypeDescriptor implementation.
		/// </summary>
		public  AttributeCollection GetAttributes() {
			return TypeDescriptor.GetAttributes(this, true);
		}
		/// <summary>
		/// The class name comes from reflection on this type, not from the option entries.
		/// </summary>
		public string GetClassName() {
			return TypeDescriptor.GetClassName(this, true);
		}
		public string GetComponentName() {
			return TypeDescriptor.GetComponentName(this, true);
		}
		/// <summary>
		/// Any converter found here is the one reflected from this class's attributes; the option
		/// entries have no influence on it.
		/// </summary>
		public TypeConverter GetConverter() {
			return TypeDescriptor.GetConverter(this, true);
		}
		public EventDescriptor GetDefaultEvent() {
			return TypeDescriptor.GetDefaultEvent(this, true);
		}
		/// <summary>
		/// The default property is looked up through reflection, so it is independent of the
		/// collection that GetProperties builds.
		/// </summary>
		public PropertyDescriptor GetDefaultProperty() {
			return TypeDescriptor.GetDefaultProperty(this, true);
		}
		/// <summary>
		/// The requested editor base type is forwarded unchanged, so editor lookup uses only
		/// attributes declared on this class.
		/// </summary>
		public object GetEditor(Type editorBaseType) {
			return TypeDescriptor.GetEditor(this, editorBaseType, true);
		}
		/// <summary>
		/// The attributes argument is not forwarded, so this overload returns the same reflected
		/// events as the parameterless one below.
		/// </summary>
		public EventDescriptorCollection GetEvents(Attribute[] attributes) {
			return TypeDescriptor.GetEvents(this, true);
		}
		public EventDescriptorCollection GetEvents() {
			return TypeDescriptor.GetEvents(this, true);
		}
		/// <summary>
		/// Builds the property list on the first call and returns the cached list afterwards. The
		/// attributes argument is never read, so callers get the full list whatever filter they
		/// pass. The build assumes setOptions has already supplied a non-null array and profile.
		/// </summary>
		public PropertyDescriptorCollection GetProperties(Attribute[] attributes)
		{
			// This null check is the only thing that decides whether a build happens. Once either
			// overload has filled _properties, neither overload enters this block again.
			if (_properties == null)
			{
				// Reflected properties of this class, fetched with custom descriptors bypassed.
				// Calling the overload without true would route straight back into this method.
				// Its first entry, orig[0], is handed to every descriptor created below, so all
				// entries share it and differ only in index, text and block string.
				PropertyDescriptorCollection orig = TypeDescriptor.GetProperties(this, true);
				// Starts from an empty collection built from a null array. Only the mapped option
				// indices, and none of the reflected members, end up in what is returned.
				_properties = new PropertyDescriptorCollection(null);
				// Because entries are added as x climbs, the collection is ordered by index, not
				// by the order the cases are written. For example, index 11 ("Other") comes before
				// 30 ("Alert"), which comes before 40 ("XL"). Flag values are never read here;
				// only the length matters.
				for (int x=0; x<_options.Length;x++)
                {
					// Each case maps one index to a message key and to a fourth argument: "XL",
					// "Word", "Executive", "Alert" or "Other". Some indices have no case, such as
					// 0 to 10, 14 to 19, 27 to 29, 55, 64 to 70, 82 to 90, 100 to 104, 107 to 109,
					// 118, 119 and 129. Those indices fall to default and add nothing.
					switch (x)
					{
						// Each descriptor receives four arguments: the shared reflected
						// descriptor, the loop index x that ties it back to a position in the flag
						// array, the translated text for the message key, and the block string.
						// Every case below follows this pattern.
						case 40: //XL
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@QMOD_DATALINK"),"XL")	) ;
							break;
						// Index 41 uses a different key from index 42, so these two neighbouring
						// "XL" entries get separate texts.
						case 41: //XL
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@QMOD_SUMLNKBD"),"XL")	) ;
							break;
						case 42: //XL
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@QMOD_SUMLINK"),"XL")	) ;
							break;
						case 43: //XL
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@QMOD_SUMREPT"),"XL")	) ;
							break;
						case 44: //XL
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@QMOD_DETRPT"),"XL")	) ;
							break;
						case 45: //XL
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@SUNSYS_SDP"),	"XL")	) ;
							break;
						case 46: //XL
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@SEND_DATA"),	"XL")	) ;
							break;
						case 47: //XL
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@SEND_REF_DET"),	"XL")	) ;
							break;
						case 48: //XL
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@MACRO_BUILDER"),	"XL")	) ;
							break;
						case 49: //XL
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@RECALCULATE"),	"XL")	) ;
							break;
						case 50: //XL
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@FORMAT_TAB"),	"XL")	) ;
							break;
						case 51: //XL
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@XLB_DATASELECT"),	"XL")	) ;
							break;
						case 52: //XL
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@FUNCTION_LNCR"),	"XL")	) ;
							break;
						case 53: //XL
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@EMAIL"),	"XL")	) ;
							break;
						case 54: //XL
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@DRILLDOWN"),	"XL")	) ;
							break;
						// Index 55 has no case, so the "XL" entries jump from index 54 straight to
						// 56 and the flag at position 55 gets no entry.
						case 56: //XL
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@CUBE"),	"XL")	) ;
							break;
						case 57: //XL
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@FORMULA_FILL"),	"XL")	) ;
							break;
						case 58: //XL
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@TASKS"),	"XL")	) ;
							break;
						case 59: //XL
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@REPWIZ"),	"XL")	) ;
							break;
						// Index 135 is written among the "XL" cases. Because insertion follows the
						// loop index, its entry lands after index 134's "Other" entry, not next to
						// index 59.
						case 135: //XL Offline
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@FORMULA_OFFLIN"),"XL")	) ;
							break;
						// The "Word" cases reuse keys already used for "XL", for example
						// @QMOD_DATALINK for both 40 and 71. Two entries can therefore carry
						// identical translated text and differ only in index and fourth argument.
						case 71: //Word
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@QMOD_DATALINK"),	"Word")	) ;
							break;
						case 72: //Word
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@QMOD_SUMLINK"),	"Word")	) ;
							break;
						case 73: //Word
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@QMOD_DETRPT"),	"Word")	) ;
							break;
						case 74: //Word
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@QMOD_SUMREPT"),	"Word")	) ;
							break;
						case 75: //Word
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@MERGE"),	"Word")	) ;
							break;
						case 76: //Word
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@RECALCULATE"),	"Word")	) ;
							break;
						case 77: //Word
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,	
								_prof.oCulture.TransMes("@EE"),	"Word")	) ;
							break;
						case 78: //Word
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@EMAIL"),	"Word")	) ;
							break;
						case 79: //Word
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@FORMAT_TAB"),	"Word")	) ;
							break;
						case 80: //Word
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@DRILLDOWN"),	"Word")	) ;
							break;
						case 81: //Word
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@CUBE"),	"Word")	) ;
							break;
						// Indices 91 to 99 pass "Executive" as the fourth argument. The descriptor
						// receives that string, whatever the trailing comments say.
						case 91: //Excel
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@QMOD_DATALINK"),	"Executive")	) ;
							break;
						case 92: //Excel
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@QMOD_SUMLINK"),	"Executive")	) ;
							break;
						case 93: //Excel
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@QMOD_DETRPT"),	"Executive")	) ;
							break;
						case 94: //Excel
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@QMOD_SUMREPT"),	"Executive")	) ;
							break;
						case 95: //Excel
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@CUBE"),	"Executive")	) ;
							break;
						case 96: //Excel
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@EMAIL"),	"Executive")	) ;
							break;
						case 97: //Excel
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@DESIGNER"),	"Executive")	) ;
							break;
						case 98: //Excel
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@SAVE"),	"Executive")	) ;
							break;
						case 99: //Excel
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@SAVE_AS"),	"Executive")	) ;
							break;
						case 110: //Excel
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@CHART"),	"Executive")	) ;
							break;
						case 111: //Excel
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@ARCHIVE"),	"Executive")	) ;
							break;
						case 112: //Excel
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@PROMPT"),	"Executive")	) ;
							break;
						case 113: //Excel
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@SAVE_DRILLPATH"),	"Executive")	) ;
							break;
						case 114: //Excel
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@BGT_DISPATTACH"),	"Executive")	) ;
							break;
						case 115: //Excel
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@PRESETBOOKS"),	"Executive")	) ;
							break;
						case 116: //Excel
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@STANDWORKBOOKS"),	"Executive")	) ;
							break;
						case 117: //Excel
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@FORMAT_TAB"),	"Executive")	) ;
							break;
						case 120: //Excel
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@DRILLDOWN"),	"Executive")	) ;
							break;
						case 121: //Excel
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@TRANSS"),	"Executive")	) ;
							break;
						case 122: //Excel
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@WORKSHT_EXPAND"),	"Executive")	) ;
							break;
						// Index 123 passes "XL" as the fourth argument. Its neighbours 122 and 124
						// both pass "Executive".
						case 123:
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@WORKSHT_BREAKO"),"XL")	) ;
							break;
						case 124: //Excel
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@WORKSHT_FILTER"),	"Executive")	) ;
							break;
						case 125: //Excel
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@CUST_DRILL"),	"Executive")	) ;
							break;
						case 126: //Excel
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@TASKS"),	"Executive")	) ;
							break;
						case 127: //Excel (Web)
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@DRILL_SPECIAL"),	"Executive")	) ;					
							break;
						case 130: //Excel
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@MNU_PRINT"),	"Executive")	) ;
							break;
						case 131: //Excel
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@OUTPUT_TO_PDF"),	"Executive")	) ;
							break;
						case 132: //Excel
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@OUTPUT_2_OFFIC"),	"Executive")	) ;
							break;
						case 133: //Excel output html
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@OUTPUT_HTML"),	"Executive")	) ;
							break;
						// The "Alert" indices form three runs: 30 to 39, 60 to 63, and 105 to 106.
						// Since entries are added in index order, the first run precedes every
						// "XL" entry and the other two come after some of them.
						case 30: //Alert
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@VIS_ETL"),	"Alert")	) ;
							break;
						case 31: //Alert
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@COMMAND_LINE"),	"Alert")	) ;
							break;
						case 32: //Alert
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@EMAIL"),	"Alert")	) ;
							break;
						case 33: //Alert
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@TASK_SCHEDULE"),	"Alert")	) ;
							break;
						case 34: //Alert
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@VISION_EXEC_WK"),	"Alert")	) ;
							break;
						case 35: //Alert
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@EXCEL_WBOOK"),	"Alert")	) ;
							break;
						case 36: //Alert
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@VISION_WORD&"),	"Alert")	) ;
							break;
						case 37: //Alert
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@ALERT_FUNCTN"),	"Alert")	) ;
							break;
						case 38: //Alert
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@EXIT_TASK"),	"Alert")	) ;
							break;
						case 39: //Alert
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@DELAY_TASK"),	"Alert")	) ;
							break;
						case 60: //Alert
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@RESCHED_ON_ERR"),	"Alert")	) ;
							break;
						case 61: //Alert
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@RESCHED_TASK"),	"Alert")	) ;
							break;
						case 62: //Alert
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@WORK_STAT_MSG"),	"Alert")	) ;
							break;
						case 63: //Alert
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@PRODUCT_TASK"),	"Alert")	) ;
							break;
						case 105: //Alert
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@BGT_MAINTITLE"),	"Alert")	) ;
							break;
						// The literal "Generic " is placed in front of the translated text.
						// Indices 105 and 106 thus share one message key but get different texts:
						// if the key translates to T, index 105 gets "T" and index 106 gets
						// "Generic T". The prefix itself is not passed through TransMes.
						case 106: //Alert
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								"Generic " + _prof.oCulture.TransMes("@BGT_MAINTITLE"),	"Alert")	) ;
							break;
						// The "Other" indices also arrive in several runs: 11 to 13, 20 to 26,
						// 128, 134, and 136 to 139.
						case 11: //Other
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@SD_MAINTENANCE"),	"Other")	) ;
							break;
						case 12: //Other
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@BGT_TTSECURITY"),	"Other")	) ;
							break;
						// Index 13 is paired with index 12 the same way 106 is paired with 105:
						// one key, with the untranslated "Generic " prefix on the higher index.
						case 13: //Other
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								"Generic " + _prof.oCulture.TransMes("@BGT_TTSECURITY"),	"Other")	) ;
							break;
						// Index 128 gets the prefixed form of @ACCESS and index 134 gets the plain
						// form. In the collection, 128 comes first because its index is lower.
						case 128: //Other
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								"Generic " + _prof.oCulture.TransMes("@ACCESS"),	"Other")	) ;
							break;
						case 134: //Other
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@ACCESS"),	"Other")	) ;
							break;
						case 20: //Other
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@DICTIONARY"),	"Other")	) ;
							break;
						case 21: //Other
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@FORMAT_TAB"),	"Other")	) ;
							break;
						case 22: //Other
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@CURR_PRD_DATE"),	"Other")	) ;
							break;
						case 23: //Other
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@LANGUAGES"),	"Other")	) ;
							break;
						case 24: //Other
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@LANGUAGE_REF"),	"Other")	) ;
							break;
						case 25: //Other
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@HIERARCHIES"),	"Other")	) ;
							break;
						case 26: //Other
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@DETAILS_SHOW"),	"Other")	) ;
							break;
						// The text joins two translations with a single space. For example, if
						// @TEMPLATE gives "Template" and @SAVE gives "Save", the entry text is
						// "Template Save", with the words always in that order.
						case 136:	//Web Save Template
							_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@TEMPLATE") + " " + 
								_prof.oCulture.TransMes("@SAVE"),	"Other")) ;
							break;
						case 137:	//Open Template
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@TEMPLATE") + " " + 
								_prof.oCulture.TransMes("@OPEN"),	"Other")) ;
							break;
						// Indices 137 to 139 build their texts from the same two-part form, with
						// @OPEN, @EDIT and @DELETE as the second key. Index 139 is the highest
						// mapped index.
						case 138:	//Edit Template
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@TEMPLATE") + " " + 
								_prof.oCulture.TransMes("@EDIT"),	"Other")) ;
							break;
						case 139:	//Delete Template
							_properties.Add(new ProfileApplicationOptionsDescriptor(
								orig[0],
								x,
								_prof.oCulture.TransMes("@TEMPLATE") + " " + 
								_prof.oCulture.TransMes("@DELETE"),	"Other")) ;
							break;
						// Unmapped indices add nothing. Index 0 is unmapped, so any non-empty
						// array yields fewer entries than its length.
						default:
						    break;
					}
				}
			}
			// Returns the cached collection itself. For an empty flag array this is an empty
			// collection, and it stays cached, so a later setOptions with a longer array still
			// yields no entries.
			return _properties;
		}
		/// <summary>
		/// Parameterless overload. Its case table matches the attribute overload's entry for entry.
		/// Both write the shared _properties field, so whichever overload runs first decides the
		/// collection that both return.
		/// </summary>
		public PropertyDescriptorCollection GetProperties() {
			if (_properties == null) {
				// Fetched only during the first build. Indexing orig[0] happens inside the cases,
				// so the reflected collection is indexed only when some mapped index is reached.
				PropertyDescriptorCollection orig = TypeDescriptor.GetProperties(this, true);
				_properties = new PropertyDescriptorCollection(null);
				// With fewer than 12 elements no case matches, because the lowest mapped index is
				// 11, and orig[0] is never read. With exactly 12 elements, only index 11 produces
				// an entry.
				for (int x=0; x<_options.Length;x++)
				{
					switch (x)
					{
							// Same mapping as the first overload: the shared reflected descriptor,
							// the loop index, the translated text for the key and the block
							// string, in that argument order.
							case 40: //XL
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@QMOD_DATALINK"),"XL")	) ;
								break;
							case 41: //XL
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@QMOD_SUMLNKBD"),"XL")	) ;
								break;
							case 42: //XL
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@QMOD_SUMLINK"),"XL")	) ;
								break;
							case 43: //XL
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@QMOD_SUMREPT"),"XL")	) ;
								break;
							case 44: //XL
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@QMOD_DETRPT"),"XL")	) ;
								break;
							case 45: //XL
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@SUNSYS_SDP"),	"XL")	) ;
								break;
							case 46: //XL
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@SEND_DATA"),	"XL")	) ;
								break;
							case 47: //XL
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@SEND_REF_DET"),	"XL")	) ;
								break;
							case 48: //XL
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@MACRO_BUILDER"),	"XL")	) ;
								break;
							case 49: //XL
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@RECALCULATE"),	"XL")	) ;
								break;
							case 50: //XL
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@FORMAT_TAB"),	"XL")	) ;
								break;
							case 51: //XL
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@XLB_DATASELECT"),	"XL")	) ;
								break;
							case 52: //XL
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@FUNCTION_LNCR"),	"XL")	) ;
								break;
							case 53: //XL
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@EMAIL"),	"XL")	) ;
								break;
							case 54: //XL
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@DRILLDOWN"),	"XL")	) ;
								break;
							case 56: //XL
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@CUBE"),	"XL")	) ;
								break;
							case 57: //XL
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@FORMULA_FILL"),	"XL")	) ;
								break;
							case 58: //XL
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@TASKS"),	"XL")	) ;
								break;
							case 59: //XL
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@REPWIZ"),	"XL")	) ;
								break;
							// As in the other overload, index 135's entry follows index 134's in
							// the collection despite sitting with the "XL" cases here.
							case 135: //XL Offline
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@FORMULA_OFFLIN"),"XL")	) ;
								break;
							case 71: //Word
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@QMOD_DATALINK"),	"Word")	) ;
								break;
							case 72: //Word
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@QMOD_SUMLINK"),	"Word")	) ;
								break;
							case 73: //Word
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@QMOD_DETRPT"),	"Word")	) ;
								break;
							case 74: //Word
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@QMOD_SUMREPT"),	"Word")	) ;
								break;
							case 75: //Word
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@MERGE"),	"Word")	) ;
								break;
							case 76: //Word
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@RECALCULATE"),	"Word")	) ;
								break;
							case 77: //Word
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,	
									_prof.oCulture.TransMes("@EE"),	"Word")	) ;
								break;
							case 78: //Word
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@EMAIL"),	"Word")	) ;
								break;
							case 79: //Word
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@FORMAT_TAB"),	"Word")	) ;
								break;
							case 80: //Word
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@DRILLDOWN"),	"Word")	) ;
								break;
							case 81: //Word
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@CUBE"),	"Word")	) ;
								break;
							// "Executive" is the fourth argument for this run, as in the attribute
							// overload.
							case 91: //Excel
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@QMOD_DATALINK"),	"Executive")	) ;
								break;
							case 92: //Excel
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@QMOD_SUMLINK"),	"Executive")	) ;
								break;
							case 93: //Excel
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@QMOD_DETRPT"),	"Executive")	) ;
								break;
							case 94: //Excel
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@QMOD_SUMREPT"),	"Executive")	) ;
								break;
							case 95: //Excel
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@CUBE"),	"Executive")	) ;
								break;
							case 96: //Excel
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@EMAIL"),	"Executive")	) ;
								break;
							case 97: //Excel
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@DESIGNER"),	"Executive")	) ;
								break;
							case 98: //Excel
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@SAVE"),	"Executive")	) ;
								break;
							case 99: //Excel
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@SAVE_AS"),	"Executive")	) ;
								break;
							case 110: //Excel
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@CHART"),	"Executive")	) ;
								break;
							case 111: //Excel
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@ARCHIVE"),	"Executive")	) ;
								break;
							case 112: //Excel
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@PROMPT"),	"Executive")	) ;
								break;
							case 113: //Excel
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@SAVE_DRILLPATH"),	"Executive")	) ;
								break;
							case 114: //Excel
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@BGT_DISPATTACH"),	"Executive")	) ;
								break;
							case 115: //Excel
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@PRESETBOOKS"),	"Executive")	) ;
								break;
							case 116: //Excel
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@STANDWORKBOOKS"),	"Executive")	) ;
								break;
							case 117: //Excel
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@FORMAT_TAB"),	"Executive")	) ;
								break;
							case 120: //Excel
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@DRILLDOWN"),	"Executive")	) ;
								break;
							case 121: //Excel
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@TRANSS"),	"Executive")	) ;
								break;
							case 122: //Excel
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@WORKSHT_EXPAND"),	"Executive")	) ;
								break;
							// Index 123 passes "XL" here too, matching the attribute overload.
							case 123:
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@WORKSHT_BREAKO"),"XL")	) ;
								break;
							case 124: //Excel
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@WORKSHT_FILTER"),	"Executive")	) ;
								break;
							case 125: //Excel
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@CUST_DRILL"),	"Executive")	) ;
								break;
							case 126: //Excel
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@TASKS"),	"Executive")	) ;
								break;
							case 127: //Excel (Web)
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@DRILL_SPECIAL"),	"Executive")	) ;					
								break;
							case 130: //Excel
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@MNU_PRINT"),	"Executive")	) ;
								break;
							case 131: //Excel
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@OUTPUT_TO_PDF"),	"Executive")	) ;
								break;
							case 132: //Excel
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@OUTPUT_2_OFFIC"),	"Executive")	) ;
								break;
							case 133: //Excel output html
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@OUTPUT_HTML"),	"Executive")	) ;
								break;
							// Entries for 30 to 39 come before all "XL" and "Word" entries in the
							// collection, since those start at 40 and 71.
							case 30: //Alert
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@VIS_ETL"),	"Alert")	) ;
								break;
							case 31: //Alert
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@COMMAND_LINE"),	"Alert")	) ;
								break;
							case 32: //Alert
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@EMAIL"),	"Alert")	) ;
								break;
							case 33: //Alert
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@TASK_SCHEDULE"),	"Alert")	) ;
								break;
							case 34: //Alert
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@VISION_EXEC_WK"),	"Alert")	) ;
								break;
							case 35: //Alert
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@EXCEL_WBOOK"),	"Alert")	) ;
								break;
							case 36: //Alert
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@VISION_WORD&"),	"Alert")	) ;
								break;
							case 37: //Alert
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@ALERT_FUNCTN"),	"Alert")	) ;
								break;
							case 38: //Alert
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@EXIT_TASK"),	"Alert")	) ;
								break;
							case 39: //Alert
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@DELAY_TASK"),	"Alert")	) ;
								break;
							case 60: //Alert
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@RESCHED_ON_ERR"),	"Alert")	) ;
								break;
							case 61: //Alert
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@RESCHED_TASK"),	"Alert")	) ;
								break;
							case 62: //Alert
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@WORK_STAT_MSG"),	"Alert")	) ;
								break;
							case 63: //Alert
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@PRODUCT_TASK"),	"Alert")	) ;
								break;
							case 105: //Alert
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@BGT_MAINTITLE"),	"Alert")	) ;
								break;
							// "Generic " is concatenated after translation, so it stays the same
							// whatever language oCulture uses.
							case 106: //Alert
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									"Generic " + _prof.oCulture.TransMes("@BGT_MAINTITLE"),	"Alert")	) ;
								break;
							case 11: //Other
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@SD_MAINTENANCE"),	"Other")	) ;
								break;
							case 12: //Other
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@BGT_TTSECURITY"),	"Other")	) ;
								break;
							case 13: //Other
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									"Generic " + _prof.oCulture.TransMes("@BGT_TTSECURITY"),	"Other")	) ;
								break;
							// Index 128 gets the prefixed @ACCESS text and index 134 the plain
							// one, ordered by index in the collection.
							case 128: //Other
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									"Generic " + _prof.oCulture.TransMes("@ACCESS"),	"Other")	) ;
								break;
							case 134: //Other
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@ACCESS"),	"Other")	) ;
								break;
							case 20: //Other
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@DICTIONARY"),	"Other")	) ;
								break;
							case 21: //Other
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@FORMAT_TAB"),	"Other")	) ;
								break;
							case 22: //Other
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@CURR_PRD_DATE"),	"Other")	) ;
								break;
							case 23: //Other
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@LANGUAGES"),	"Other")	) ;
								break;
							case 24: //Other
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@LANGUAGE_REF"),	"Other")	) ;
								break;
							case 25: //Other
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@HIERARCHIES"),	"Other")	) ;
								break;
							case 26: //Other
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@DETAILS_SHOW"),	"Other")	) ;
								break;
							// The two translated parts are joined by a single space, in the fixed
							// order @TEMPLATE then @SAVE.
							case 136:	//Web Save Template
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@TEMPLATE") + " " + 
									_prof.oCulture.TransMes("@SAVE"),	"Other")) ;
								break;
							case 137:	//Open Template
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@TEMPLATE") + " " + 
									_prof.oCulture.TransMes("@OPEN"),	"Other")) ;
								break;
							case 138:	//Edit Template
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@TEMPLATE") + " " + 
									_prof.oCulture.TransMes("@EDIT"),	"Other")) ;
								break;
							case 139:	//Delete Template
								_properties.Add(new ProfileApplicationOptionsDescriptor(
									orig[0],
									x,
									_prof.oCulture.TransMes("@TEMPLATE") + " " + 
									_prof.oCulture.TransMes("@DELETE"),	"Other")) ;
								break;
							// Indices without a case add no entry here either, so both overloads
							// give the same count for the same array.
							default:
								break;
					}
				}
			}
			// Returns the shared cache. The collection was created from a null array and can be
			// modified, so a caller's Add or Remove on it is seen by later calls of either
			// overload.
			return _properties;
		}

		/// <summary>
		/// Returns this instance for any descriptor and never examines pd. Consumers that ask for
		/// the owner of an option entry get this object, whose fields hold the flag array and
		/// profile.
		/// </summary>
		public object GetPropertyOwner(PropertyDescriptor pd) {
			return this;
		}
	}
}
