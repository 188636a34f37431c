/*
 * Shows one group of a user profile's boolean permission flags as a checkable list and writes each
 * toggle straight back into the caller's flag array. The caller picks the group with setType, then
 * passes the whole flag array to setData, which builds AppOptionItem entries for that group: the
 * current value, the array position and a translated caption. The Load event turns those entries
 * into ListView items whose Tag holds the array position as a string. The ItemCheck handler uses
 * that Tag to update the same array, and getData hands the array back. setType and then setData
 * must run before the control loads, or populateOptions finds no entry list.
 */
using System;
using System.Drawing;
using System.Collections;
using System.ComponentModel;
using System.Windows.Forms;

namespace Agora.Setup
{
	public class ctlUserProfileVisionAppOptions : System.Windows.Forms.UserControl
	{
		/// <summary>
		/// Checkbox list in List view; the designer fills it with 17 blank placeholder items, which
		/// populateOptions clears before adding the real entries.
		/// </summary>
		private System.Windows.Forms.ListView lvAppOptions;
        private System.Windows.Forms.ContextMenu menuOptions;
		private System.ComponentModel.Container components;
		/// <summary>
		/// Picks which block of flag positions setData reads; for any value outside the five
		/// members the default branch leaves the entry list empty.
		/// </summary>
		public enum PROFILE_APP_TYPE
		{
			XL,
			WORD,
			EXEC,
			ALERT,
			OTHER
		}
		/// <summary>
		/// Defaults to XL, the first enum member, if setType is never called.
		/// </summary>
		private PROFILE_APP_TYPE type;
		/// <summary>
		/// The caller's array itself, since arrays are reference types, so ItemCheck writes are
		/// visible to the caller even without calling getData.
		/// </summary>
		private bool[] options;
        /// <summary>
        /// Rebuilt from scratch by every setData call and null until the first one, which
        /// populateOptions would then dereference on Load.
        /// </summary>
        private ArrayList AppOptionItemList;
		/// <summary>
		/// Supplies oCulture, whose TransMesPlus turns each caption key into the text shown for an
		/// entry.
		/// </summary>
		private UserProfile oUserProfile;

		/// <summary>
		/// Designer layout; the placeholder items and their StateImageIndex settings are discarded
		/// once populateOptions runs.
		/// </summary>
		private void InitializeComponent()
		{
            System.Windows.Forms.ListViewItem listViewItem1 = new System.Windows.Forms.ListViewItem("");
            System.Windows.Forms.ListViewItem listViewItem2 = new System.Windows.Forms.ListViewItem("");
            System.Windows.Forms.ListViewItem listViewItem3 = new System.Windows.Forms.ListViewItem("");
            System.Windows.Forms.ListViewItem listViewItem4 = new System.Windows.Forms.ListViewItem("");
            System.Windows.Forms.ListViewItem listViewItem5 = new System.Windows.Forms.ListViewItem("");
            System.Windows.Forms.ListViewItem listViewItem6 = new System.Windows.Forms.ListViewItem("");
            System.Windows.Forms.ListViewItem listViewItem7 = new System.Windows.Forms.ListViewItem("");
            System.Windows.Forms.ListViewItem listViewItem8 = new System.Windows.Forms.ListViewItem("");
            System.Windows.Forms.ListViewItem listViewItem9 = new System.Windows.Forms.ListViewItem("");
            System.Windows.Forms.ListViewItem listViewItem10 = new System.Windows.Forms.ListViewItem("");
            System.Windows.Forms.ListViewItem listViewItem11 = new System.Windows.Forms.ListViewItem("");
            System.Windows.Forms.ListViewItem listViewItem12 = new System.Windows.Forms.ListViewItem("");
            System.Windows.Forms.ListViewItem listViewItem13 = new System.Windows.Forms.ListViewItem("");
            System.Windows.Forms.ListViewItem listViewItem14 = new System.Windows.Forms.ListViewItem("");
            System.Windows.Forms.ListViewItem listViewItem15 = new System.Windows.Forms.ListViewItem("");
            System.Windows.Forms.ListViewItem listViewItem16 = new System.Windows.Forms.ListViewItem("");
            System.Windows.Forms.ListViewItem listViewItem17 = new System.Windows.Forms.ListViewItem("");
            this.lvAppOptions = new System.Windows.Forms.ListView();
            this.menuOptions = new System.Windows.Forms.ContextMenu();
            this.SuspendLayout();
            // 
            // lvAppOptions
            // 
            this.lvAppOptions.CheckBoxes = true;
            this.lvAppOptions.ContextMenu = this.menuOptions;
            listViewItem1.StateImageIndex = 0;
            listViewItem2.StateImageIndex = 0;
            listViewItem3.StateImageIndex = 0;
            listViewItem4.StateImageIndex = 0;
            listViewItem5.StateImageIndex = 0;
            listViewItem6.StateImageIndex = 0;
            listViewItem7.StateImageIndex = 0;
            listViewItem8.StateImageIndex = 0;
            listViewItem9.StateImageIndex = 0;
            listViewItem10.StateImageIndex = 0;
            listViewItem11.StateImageIndex = 0;
            listViewItem12.StateImageIndex = 0;
            listViewItem13.StateImageIndex = 0;
            listViewItem14.StateImageIndex = 0;
            listViewItem15.StateImageIndex = 0;
            listViewItem16.StateImageIndex = 0;
            listViewItem17.StateImageIndex = 0;
            this.lvAppOptions.Items.AddRange(new System.Windows.Forms.ListViewItem[] {
            listViewItem1,
            listViewItem2,
            listViewItem3,
            listViewItem4,
            listViewItem5,
            listViewItem6,
            listViewItem7,
            listViewItem8,
            listViewItem9,
            listViewItem10,
            listViewItem11,
            listViewItem12,
            listViewItem13,
            listViewItem14,
            listViewItem15,
            listViewItem16,
            listViewItem17});
            this.lvAppOptions.Location = new System.Drawing.Point(3, 0);
            this.lvAppOptions.Name = "lvAppOptions";
            this.lvAppOptions.Size = new System.Drawing.Size(102, 111);
            this.lvAppOptions.TabIndex = 0;
            this.lvAppOptions.UseCompatibleStateImageBehavior = false;
            this.lvAppOptions.View = System.Windows.Forms.View.List;
            this.Controls.Add(this.lvAppOptions);
            this.Name = "ctlUserProfileVisionAppOptions";
            this.Size = new System.Drawing.Size(357, 349);
            this.ResumeLayout(false);

		}

		public ctlUserProfileVisionAppOptions(UserProfile oUserProfile)
		{
			// Stored before InitializeComponent because setData later reads oUserProfile.oCulture
			// for every caption.
			this.oUserProfile = oUserProfile;
			InitializeComponent();
			// Load runs once, before the control is first shown, so setData has to be called
			// before the control is displayed.
			Load += new EventHandler(this.ctlUserProfileVisionAppOptions_Load);
			// ItemCheck fires before the item's Checked value changes, which is why the handler
			// reads e.NewValue rather than item.Checked.
			lvAppOptions.ItemCheck += new ItemCheckEventHandler(this.lvAppOptions_ItemCheck);
			Dock = DockStyle.Fill;
		}

		/// <summary>
		/// Detaching with freshly created delegates works because delegate equality compares target
		/// and method, so these remove the handlers attached in the constructor.
		/// </summary>
		protected override void Dispose( bool disposing )
		{
			if( disposing )
			{
				Load -= new EventHandler(this.ctlUserProfileVisionAppOptions_Load);
				lvAppOptions.ItemCheck -= new ItemCheckEventHandler(this.lvAppOptions_ItemCheck);
				if(components != null)
				{
					components.Dispose();
				}
			}
			base.Dispose( disposing );
		}

		private void ctlUserProfileVisionAppOptions_Load(object sender, EventArgs e)
		{
			populateOptions(lvAppOptions);
		}

		/// <summary>
		/// Only stores the group; it has no effect on the list until the next setData call, so call
		/// it first.
		/// </summary>
		public void setType(PROFILE_APP_TYPE type)
		{
			this.type = type;
		}

		/// <summary>
		/// Copies each listed flag into an AppOptionItem, so later array changes made before Load
		/// are not shown. The array must cover the highest position the chosen group reads: 135 for
		/// XL, 81 for WORD, 133 for EXEC, 106 for ALERT and 139 for OTHER (length at least 140); a
		/// shorter array throws IndexOutOfRangeException here.
		/// </summary>
		public void setData(bool[] options)
		{
            AppOptionItemList = new ArrayList();
			this.options = options;
			switch(type)
			{
				case PROFILE_APP_TYPE.XL:
                    // Example: if options[40] is true, this entry has VAL true and INDEX 40, and
                    // its list item later starts checked with Tag "40".
                    AppOptionItemList.Add(new AppOptionItem(options[40], 40, oUserProfile.oCulture.TransMesPlus("@QMOD_DATALINK")));
                    AppOptionItemList.Add(new AppOptionItem(options[41], 41, oUserProfile.oCulture.TransMesPlus("@QMOD_SUMLNKBD")));
                    AppOptionItemList.Add(new AppOptionItem(options[42], 42, oUserProfile.oCulture.TransMesPlus("@QMOD_SUMLINK")));
                    AppOptionItemList.Add(new AppOptionItem(options[43], 43, oUserProfile.oCulture.TransMesPlus("@QMOD_SUMREPT")));
                    AppOptionItemList.Add(new AppOptionItem(options[44], 44, oUserProfile.oCulture.TransMesPlus("@QMOD_DETRPT")));
                    AppOptionItemList.Add(new AppOptionItem(options[45], 45, oUserProfile.oCulture.TransMesPlus("@SUNSYS_SDP")));
                    AppOptionItemList.Add(new AppOptionItem(options[46], 46, oUserProfile.oCulture.TransMesPlus("@SEND_DATA")));
                    AppOptionItemList.Add(new AppOptionItem(options[47], 47, oUserProfile.oCulture.TransMesPlus("@SEND_REF_DET")));
                    AppOptionItemList.Add(new AppOptionItem(options[48], 48, oUserProfile.oCulture.TransMesPlus("@MACRO_BUILDER")));
                    AppOptionItemList.Add(new AppOptionItem(options[49], 49, oUserProfile.oCulture.TransMesPlus("@RECALCULATE")));
                    AppOptionItemList.Add(new AppOptionItem(options[50], 50, oUserProfile.oCulture.TransMesPlus("@FORMAT_TAB")));
                    AppOptionItemList.Add(new AppOptionItem(options[51], 51, oUserProfile.oCulture.TransMesPlus("@XLB_DATASELECT")));
                    AppOptionItemList.Add(new AppOptionItem(options[52], 52, oUserProfile.oCulture.TransMesPlus("@FUNCTION_LNCR")));
                    AppOptionItemList.Add(new AppOptionItem(options[53], 53, oUserProfile.oCulture.TransMesPlus("@EMAIL")));
                    AppOptionItemList.Add(new AppOptionItem(options[54], 54, oUserProfile.oCulture.TransMesPlus("@DRILLDOWN")));
                    // The XL block reads 40 through 54 and 56 through 59, so position 55 is not
                    // shown in this group.
                    AppOptionItemList.Add(new AppOptionItem(options[56], 56, oUserProfile.oCulture.TransMesPlus("@CUBE")));
                    AppOptionItemList.Add(new AppOptionItem(options[57], 57, oUserProfile.oCulture.TransMesPlus("@FORMULA_FILL")));
                    AppOptionItemList.Add(new AppOptionItem(options[58], 58, oUserProfile.oCulture.TransMesPlus("@TASKS")));
                    AppOptionItemList.Add(new AppOptionItem(options[59], 59, oUserProfile.oCulture.TransMesPlus("@REPWIZ")));
                    // List order follows the order of the Add calls rather than position, so 135
                    // appears last in the XL list.
                    AppOptionItemList.Add(new AppOptionItem(options[135], 135, oUserProfile.oCulture.TransMesPlus("@FORMULA_OFFLIN")));
					break;
				case PROFILE_APP_TYPE.WORD:
                    AppOptionItemList.Add(new AppOptionItem(options[71], 71, oUserProfile.oCulture.TransMesPlus("@QMOD_DATALINK")));
                    AppOptionItemList.Add(new AppOptionItem(options[72], 72, oUserProfile.oCulture.TransMesPlus("@QMOD_SUMLINK")));
                    AppOptionItemList.Add(new AppOptionItem(options[73], 73, oUserProfile.oCulture.TransMesPlus("@QMOD_DETRPT")));
                    AppOptionItemList.Add(new AppOptionItem(options[74], 74, oUserProfile.oCulture.TransMesPlus("@QMOD_SUMREPT")));
                    AppOptionItemList.Add(new AppOptionItem(options[75], 75, oUserProfile.oCulture.TransMesPlus("@MERGE")));
                    AppOptionItemList.Add(new AppOptionItem(options[76], 76, oUserProfile.oCulture.TransMesPlus("@RECALCULATE")));
                    AppOptionItemList.Add(new AppOptionItem(options[77], 77, oUserProfile.oCulture.TransMesPlus("@EE")));
                    AppOptionItemList.Add(new AppOptionItem(options[78], 78, oUserProfile.oCulture.TransMesPlus("@EMAIL")));
                    AppOptionItemList.Add(new AppOptionItem(options[79], 79, oUserProfile.oCulture.TransMesPlus("@FORMAT_TAB")));
                    AppOptionItemList.Add(new AppOptionItem(options[80], 80, oUserProfile.oCulture.TransMesPlus("@DRILLDOWN")));
                    AppOptionItemList.Add(new AppOptionItem(options[81], 81, oUserProfile.oCulture.TransMesPlus("@CUBE")));
					break;
				case PROFILE_APP_TYPE.EXEC:
                    // EXEC positions are not contiguous: 91 to 99, 110 to 117, 120 to 127 and 130
                    // to 133.
                    AppOptionItemList.Add(new AppOptionItem(options[91], 91, oUserProfile.oCulture.TransMesPlus("@QMOD_DATALINK")));
                    AppOptionItemList.Add(new AppOptionItem(options[92], 92, oUserProfile.oCulture.TransMesPlus("@QMOD_SUMLINK")));
                    AppOptionItemList.Add(new AppOptionItem(options[93], 93, oUserProfile.oCulture.TransMesPlus("@QMOD_DETRPT")));
                    AppOptionItemList.Add(new AppOptionItem(options[94], 94, oUserProfile.oCulture.TransMesPlus("@QMOD_SUMREPT")));
                    AppOptionItemList.Add(new AppOptionItem(options[95], 95, oUserProfile.oCulture.TransMesPlus("@CUBE")));
                    AppOptionItemList.Add(new AppOptionItem(options[96], 96, oUserProfile.oCulture.TransMesPlus("@EMAIL")));
                    AppOptionItemList.Add(new AppOptionItem(options[97], 97, oUserProfile.oCulture.TransMesPlus("@DESIGNER")));
                    AppOptionItemList.Add(new AppOptionItem(options[98], 98, oUserProfile.oCulture.TransMesPlus("@SAVE")));
                    AppOptionItemList.Add(new AppOptionItem(options[99], 99, oUserProfile.oCulture.TransMesPlus("@SAVE_AS")));
                    AppOptionItemList.Add(new AppOptionItem(options[110], 110, oUserProfile.oCulture.TransMesPlus("@CHART")));
                    AppOptionItemList.Add(new AppOptionItem(options[111], 111, oUserProfile.oCulture.TransMesPlus("@ARCHIVE")));
                    AppOptionItemList.Add(new AppOptionItem(options[112], 112, oUserProfile.oCulture.TransMesPlus("@PROMPT")));
                    AppOptionItemList.Add(new AppOptionItem(options[113], 113, oUserProfile.oCulture.TransMesPlus("@SAVE_DRILLPATH")));
                    AppOptionItemList.Add(new AppOptionItem(options[114], 114, oUserProfile.oCulture.TransMesPlus("@BGT_DISPATTACH")));
                    AppOptionItemList.Add(new AppOptionItem(options[115], 115, oUserProfile.oCulture.TransMesPlus("@PRESETBOOKS")));
                    AppOptionItemList.Add(new AppOptionItem(options[116], 116, oUserProfile.oCulture.TransMesPlus("@STANDWORKBOOKS")));
                    AppOptionItemList.Add(new AppOptionItem(options[117], 117, oUserProfile.oCulture.TransMesPlus("@FORMAT_TAB")));
                    AppOptionItemList.Add(new AppOptionItem(options[120], 120, oUserProfile.oCulture.TransMesPlus("@DRILLDOWN")));
                    AppOptionItemList.Add(new AppOptionItem(options[121], 121, oUserProfile.oCulture.TransMesPlus("@TRANSS")));
                    AppOptionItemList.Add(new AppOptionItem(options[122], 122, oUserProfile.oCulture.TransMesPlus("@WORKSHT_EXPAND")));
                    AppOptionItemList.Add(new AppOptionItem(options[123], 123, oUserProfile.oCulture.TransMesPlus("@WORKSHT_BREAKO")));
                    AppOptionItemList.Add(new AppOptionItem(options[124], 124, oUserProfile.oCulture.TransMesPlus("@WORKSHT_FILTER")));
                    AppOptionItemList.Add(new AppOptionItem(options[125], 125, oUserProfile.oCulture.TransMesPlus("@CUST_DRILL")));
                    AppOptionItemList.Add(new AppOptionItem(options[126], 126, oUserProfile.oCulture.TransMesPlus("@TASKS")));
                    AppOptionItemList.Add(new AppOptionItem(options[127], 127, oUserProfile.oCulture.TransMesPlus("@DRILL_SPECIAL")));
                    AppOptionItemList.Add(new AppOptionItem(options[130], 130, oUserProfile.oCulture.TransMesPlus("@MNU_PRINT")));
                    AppOptionItemList.Add(new AppOptionItem(options[131], 131, oUserProfile.oCulture.TransMesPlus("@OUTPUT_TO_PDF")));
                    AppOptionItemList.Add(new AppOptionItem(options[132], 132, oUserProfile.oCulture.TransMesPlus("@OUTPUT_2_OFFIC")));
                    AppOptionItemList.Add(new AppOptionItem(options[133], 133, oUserProfile.oCulture.TransMesPlus("@OUTPUT_HTML")));
					break;
				case PROFILE_APP_TYPE.ALERT:
                    // The ALERT block reads 30 to 39 and 60 to 63, then 105 and 106, and finally
                    // 64, which therefore ends up at the bottom of the list.
                    AppOptionItemList.Add(new AppOptionItem(options[30], 30, oUserProfile.oCulture.TransMesPlus("@VIS_ETL"))); //Run a VISION ETL task
                    AppOptionItemList.Add(new AppOptionItem(options[31], 31, oUserProfile.oCulture.TransMesPlus("@COMMAND_LINE"))); //Run an EXE or DOS command
                    AppOptionItemList.Add(new AppOptionItem(options[32], 32, oUserProfile.oCulture.TransMesPlus("@EMAIL"))); //Send E-Mail message
                    AppOptionItemList.Add(new AppOptionItem(options[33], 33, oUserProfile.oCulture.TransMesPlus("@TASK_SCHEDULE"))); //Create schedule
                    AppOptionItemList.Add(new AppOptionItem(options[34], 34, oUserProfile.oCulture.TransMesPlus("@VISION_EXEC_WK"))); //Produce an Vision Excel workbook (XL)
                    AppOptionItemList.Add(new AppOptionItem(options[35], 35, oUserProfile.oCulture.TransMesPlus("@EXCEL_WBOOK"))); //Produce an Excel workbook
                    AppOptionItemList.Add(new AppOptionItem(options[36], 36, oUserProfile.oCulture.TransMesPlus("@VISION_WORD&"))); //Produce a Vision Word (XW) report
                    AppOptionItemList.Add(new AppOptionItem(options[37], 37, oUserProfile.oCulture.TransMesPlus("@ALERT_FUNCTN"))); //Perform a Alert (AL) function
                    AppOptionItemList.Add(new AppOptionItem(options[38], 38, oUserProfile.oCulture.TransMesPlus("@EXIT_TASK"))); //End productiontask
                    AppOptionItemList.Add(new AppOptionItem(options[39], 39, oUserProfile.oCulture.TransMesPlus("@DELAY_TASK"))); //Pause production task
                    AppOptionItemList.Add(new AppOptionItem(options[60], 60, oUserProfile.oCulture.TransMesPlus("@RESCHED_ON_ERR"))); //Re-Schedule task on error
                    AppOptionItemList.Add(new AppOptionItem(options[61], 61, oUserProfile.oCulture.TransMesPlus("@RESCHED_TASK"))); //Re-Schedule task
                    AppOptionItemList.Add(new AppOptionItem(options[62], 62, oUserProfile.oCulture.TransMesPlus("@WORK_STAT_MSG"))); //Work Flow Status Messages
                    AppOptionItemList.Add(new AppOptionItem(options[63], 63, oUserProfile.oCulture.TransMesPlus("@PRODUCT_TASK"))); //Task scheduling
                    // This whole string, including the plus and slash, is passed as one argument
                    // to TransMesPlus.
                    AppOptionItemList.Add(new AppOptionItem(options[105], 105, oUserProfile.oCulture.TransMesPlus("@RALBETEC + / @BGT_MAINTITLE")));
                    AppOptionItemList.Add(new AppOptionItem(options[106], 106, oUserProfile.oCulture.TransMesPlus("@BGT_MAINTITLE")));
                    AppOptionItemList.Add(new AppOptionItem(options[64], 64, oUserProfile.oCulture.TransMesPlus("@REP_DSK_TITLE"))); //Report tasks
					break;
				case PROFILE_APP_TYPE.OTHER:
					// The OTHER block mixes positions in display order: 20, 22 to 26, 11, 21, 134,
					// 12, 128, 13, then 136 to 139.
					AppOptionItemList.Add(new AppOptionItem(options[20], 20, oUserProfile.oCulture.TransMesPlus("@DICTIONARY"))); //Dictionary Library
                    AppOptionItemList.Add(new AppOptionItem(options[22], 22, oUserProfile.oCulture.TransMesPlus("@CURR_PRD_DATE"))); //Current period indicator
                    AppOptionItemList.Add(new AppOptionItem(options[23], 23, oUserProfile.oCulture.TransMesPlus("@LANGUAGES"))); //Languages
                    AppOptionItemList.Add(new AppOptionItem(options[24], 24, oUserProfile.oCulture.TransMesPlus("@LANGUAGE_REF"))); //Language reference
                    AppOptionItemList.Add(new AppOptionItem(options[25], 25, oUserProfile.oCulture.TransMesPlus("@HIERARCHIES"))); //Hierarchies
                    AppOptionItemList.Add(new AppOptionItem(options[26], 26, oUserProfile.oCulture.TransMesPlus("@DETAILS_SHOW"))); //Details show table
                    AppOptionItemList.Add(new AppOptionItem(options[11], 11, oUserProfile.oCulture.TransMesPlus("@SD_MAINTENANCE"))); //Security maintenance
                    AppOptionItemList.Add(new AppOptionItem(options[21], 21, oUserProfile.oCulture.TransMesPlus("@FORMAT_TAB"))); //Formatting control
                    AppOptionItemList.Add(new AppOptionItem(options[134], 134, oUserProfile.oCulture.TransMesPlus("@BGT_CAPTION1 + / @RALBETEC + / @ACCESS")));
                    AppOptionItemList.Add(new AppOptionItem(options[12], 12, oUserProfile.oCulture.TransMesPlus("@BGT_CAPTION1 + / @RALBETEC + / @BGT_TTSECURITY")));
                    AppOptionItemList.Add(new AppOptionItem(options[128], 128, oUserProfile.oCulture.TransMesPlus("@BGT_CAPTION1 + / @ACCESS")));
                    AppOptionItemList.Add(new AppOptionItem(options[13], 13, oUserProfile.oCulture.TransMesPlus("@BGT_CAPTION1 + / @BGT_TTSECURITY")));
                    AppOptionItemList.Add(new AppOptionItem(options[136], 136, oUserProfile.oCulture.TransMesPlus("@QUERY_TMPTS + / @SAVE"))); //Queries templates save
                    AppOptionItemList.Add(new AppOptionItem(options[137], 137, oUserProfile.oCulture.TransMesPlus("@QUERY_TMPTS + / @OPEN"))); //Queries templates open
                    AppOptionItemList.Add(new AppOptionItem(options[138], 138, oUserProfile.oCulture.TransMesPlus("@QUERY_TMPTS + / @EDIT"))); //Queries templates edit
                    AppOptionItemList.Add(new AppOptionItem(options[139], 139, oUserProfile.oCulture.TransMesPlus("@QUERY_TMPTS + / @DELETE"))); //Queries templates delete
					break;
				default:
					break;
			}
		}

		/// <summary>
		/// Returns the same array passed to setData, updated by any check changes, or null if
		/// setData was never called.
		/// </summary>
		public bool[] getData()
		{
			return options;
		}

		/// <summary>
		/// Rebuilds the list from AppOptionItemList, with BeginUpdate and EndUpdate holding back
		/// repaints while the items are added.
		/// </summary>
		private void populateOptions(ListView lv)
		{
			// Scrolls to the last and then the first existing item, which on first load are the
			// designer placeholders (Count - 1 is 16 with 17 of them).
			lv.EnsureVisible(lv.Items.Count - 1);
			lv.EnsureVisible(0);
			lv.Dock = DockStyle.Fill;
			lv.Items.Clear();
			lv.BeginUpdate();
            for (int i = 0; i < AppOptionItemList.Count; i++)
			{
                // The caption comes from the translated DESC captured in setData.
                ListViewItem item = new ListViewItem(((AppOptionItem)AppOptionItemList[i]).DESC);
                // Checked is set while the item is not yet in any list; even if ItemCheck did
                // fire, it would write the same value back to the array.
                item.Checked = ((AppOptionItem)AppOptionItemList[i]).VAL;
                // The Tag keeps the array position as a string, for example "43", which the
                // ItemCheck handler converts back to 43 with Convert.ToInt32.
                item.Tag = Convert.ToString(((AppOptionItem)AppOptionItemList[i]).INDEX);
				lv.Items.Add(item);
			}
			lv.EndUpdate();
		}

		/// <summary>
		/// Maps the list position of the changed item to its array position through the Tag.
		/// Example: in the EXEC group the tenth item (e.Index 9) has Tag "110", so checking it sets
		/// options[110] to true.
		/// </summary>
		private void lvAppOptions_ItemCheck(object sender, System.Windows.Forms.ItemCheckEventArgs e)
		{
			ListViewItem lvItem = lvAppOptions.Items[e.Index];
			// Only Checked maps to true; Unchecked or Indeterminate both store false.
			options[Convert.ToInt32(lvItem.Tag)] = e.NewValue == CheckState.Checked ? true : false;
		}

	}

    /// <summary>
    /// AppOptionItem template class
    /// Sets or gets the class attributes
    /// </summary>
    public class AppOptionItem
    {
        bool val;
        /// <summary>
        /// Holds the flag as copied at setData time; check changes update the options array, not
        /// this value.
        /// </summary>
        public bool VAL
        {
            get { return val; }
            set { val = value; }
        }

        int index;
        /// <summary>
        /// The position in the profile's flag array, fixed at construction and later stored in the
        /// list item's Tag.
        /// </summary>
        public int INDEX
        {
            get { return index; }
        }

        string desc;
        public string DESC
        {
            // Caption text, already translated by setData before it is stored here.
            get { return desc; }
        }

        /// <summary>
        /// Stores the three values as given, with no range check on index and no null check on
        /// desc.
        /// </summary>
        public AppOptionItem(bool val, int index, string desc)
        {
            this.desc = desc;
            this.val = val;
            this.index = index;
        }
    }
}
