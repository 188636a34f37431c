/*
 * Shows the setup screen that matches a tree node's slash-separated tag in the console's detail
 * pane. UpdateConsole splits a tag that starts with "SETUP/" and uses the second segment to pick
 * an area. It asks the shared SetupMain for that area's data object and wraps the object in a
 * setup control. It then translates the control's children into the culture's language and hands
 * the control to ConsoleDetail, together with the menu and this item's own toolbar. The control
 * shown is also stored in SetupApplication._control, and any exception, including an error
 * returned through a ref string, is reported in a message box and replaced by a blank panel.
 */
#region Using Directives

using System;
using System.Windows.Forms;
using System.Drawing;

using Agora.Console.Library;

#endregion

namespace Agora.Console.Setup.Tree
{
   /// <summary>
   /// Tree item for the setup area of the console.
   /// </summary>
   internal class SetupTreeItem : ConsoleTreeItem
   {
      /// <summary>
      /// Source of every area's data object and of the culture used to translate each control.
      /// </summary>
      private Agora.Setup.SetupMain _setup;
      /// <summary>
      /// Detail pane that receives each chosen control through DisplayObjectUpdate.
      /// </summary>
      private ConsoleDetail _consoleDetail;
      /// <summary>
      /// Base-typed reference, used for IsRunningOnMONO; the same object is also held as
      /// SetupApplication in _setupApp.
      /// </summary>
      private ConsoleApplication _consoleApp;
      /// <summary>
      /// Its _control field is set to whichever control was last displayed, blank panel included.
      /// </summary>
      private SetupApplication _setupApp;
      private MenuStrip _menu;
      /// <summary>
      /// Toolbar created for this item and handed, with the menu, to every DisplayObjectUpdate
      /// call.
      /// </summary>
      private ToolStrip _tool;
      /// <summary>
      /// Empty panel that fills the pane, reused whenever no screen applies or an error occurs.
      /// </summary>
      private UserControl _blankControl;
      /// <summary>
      /// Route such as "SETUP/USERS"; while it is empty UpdateConsole changes nothing.
      /// </summary>
      private string _nodeTag = "";

      /// <summary>
      /// Constructor.
      /// </summary>
      public SetupTreeItem(Agora.Setup.SetupMain oSetup, ConsoleDetail oConsole,
        ConsoleApplication oApp, MenuStrip oMenu, string display, string tag)
        : base(display)
      {
         _setup = oSetup;
         _consoleDetail = oConsole;
         _consoleApp = oApp;
         // The cast throws InvalidCastException here if oApp is not a SetupApplication, so this
         // item can only be built with the setup application.
         _setupApp = (SetupApplication)oApp;
         _menu = oMenu;
         _tool = new ToolStrip();
         _nodeTag = tag;
         _blankControl = new UserControl();
         _blankControl.Dock = DockStyle.Fill;
         // Every icon index is set to -1 here, and UpdateIconIndex has an empty body, so these
         // values are never replaced by this class.
         this.Icon.IconIndexNoChildren = -1;
         this.Icon.IconIndexExpanded = -1;
         this.Icon.IconIndexExpandedNot = -1;
         this.Icon.IconIndexLeft = new int[] { -1 };
         this.IsExpanded = false;
         initialisePanel();
      }

      /// <summary>
      /// Builds an item with an empty tag, which UpdateConsole ignores because it does not start
      /// with "SETUP/".
      /// </summary>
      public SetupTreeItem(Agora.Setup.SetupMain oSetup, ConsoleDetail oConsole,
        ConsoleApplication oApp, MenuStrip oMenu, string display)
        : this(oSetup, oConsole, oApp, oMenu, display, "")
      {
      }

      /// <summary>
      /// Can be changed after construction; the new tag takes effect at the next UpdateConsole
      /// call.
      /// </summary>
      public string nodeTag
      {
         set { _nodeTag = value; }
         get { return _nodeTag; }
      }

      public void initialisePanel()
      {
      }

      /// <summary>
      /// Respond to changes in the treenode.
      /// </summary>
      public override void UpdateConsole()
      {
         // Setup calls report failure by filling this string; each non-empty result is rethrown as
         // an Exception so that the single catch block handles it.
         string sErrorDescription = "";
         // Needed as a local variable because TransWindowsControls takes it by ref, and a property
         // cannot be passed by ref.
         Control.ControlCollection oControlEnum = null;
         try
         {
            // A tag without this prefix leaves the detail pane exactly as it was.
            if (_nodeTag.StartsWith("SETUP/"))
            {
               char[] mdelimiter = { '/' };
               // For example, "SETUP/SERIAL/mod/2" splits into four segments: "SETUP", "SERIAL",
               // "mod", "2". A tag of just "SETUP/" splits into "SETUP" and an empty string, so it
               // falls to the default case.
               string[] tags = _nodeTag.Split(mdelimiter);
               // Sub-screen 1 is used unless the tag carries its own index.
               short iSubScreenIndex = 1;

               // tags[1] always exists, because the prefix guarantees at least one slash.
               switch (tags[1])
               {
                  // USERS, REMOTE and PROFILES use the same steps: fetch the data object, build
                  // its control, translate the control's children, display it, then record it on
                  // the application.
                  case "USERS":
                     {
                        Agora.Setup.UserConfiguration oUC = _setup.getUserConfigurationObject(ref sErrorDescription);
                        if (sErrorDescription != "") { throw new Exception(sErrorDescription); }
                        Agora.Setup.ctlUserConfiguration oCtl = new Agora.Setup.ctlUserConfiguration(oUC, false);
                        oControlEnum = oCtl.Controls;
                        // Translation is applied before the control reaches the pane, so it
                        // appears in the culture's language.
                        _setup.oCulture.TransWindowsControls(ref oControlEnum, _setup.oCulture.Language);									
                        _consoleDetail.DisplayObjectUpdate(_menu, _tool, oCtl, null);									
                        _setupApp._control = oCtl;
                        break;
                     }
                  case "REMOTE":
                     {
                        Agora.Setup.UserRemote oUR = _setup.getRemoteUserObject(ref sErrorDescription);
                        if (sErrorDescription != "") { throw new Exception(sErrorDescription); }
                        Agora.Setup.ctlUserRemote oCtl = new Agora.Setup.ctlUserRemote(oUR, false);
                        oControlEnum = oCtl.Controls;
                        _setup.oCulture.TransWindowsControls(ref oControlEnum, _setup.oCulture.Language);									
                        _consoleDetail.DisplayObjectUpdate(_menu, _tool, oCtl, null);									
                        _setupApp._control = oCtl;
                        break;
                     }
                  case "PROFILES":
                     {
                        Agora.Setup.UserProfile oUP = _setup.getUserProfileObject(ref sErrorDescription);
                        if (sErrorDescription != "") { throw new Exception(sErrorDescription); }
                        Agora.Setup.ctlUserProfile oCtl = new Agora.Setup.ctlUserProfile(oUP, false);
                        oControlEnum = oCtl.Controls;
                        _setup.oCulture.TransWindowsControls(ref oControlEnum, _setup.oCulture.Language);									
                        _consoleDetail.DisplayObjectUpdate(_menu, _tool, oCtl, null);									
                        _setupApp._control = oCtl;
                        break;
                     }

                  case "SECURITY":
                     {
                        Agora.Setup.SecurityViews oSV = _setup.getSecurityViewObject(ref sErrorDescription);
                        if (sErrorDescription != "") { throw new Exception(sErrorDescription); }
                        // This control's constructor also takes the error string by ref.
                        Agora.Setup.ctlSecurityView oCtl = new Agora.Setup.ctlSecurityView(oSV, false, ref sErrorDescription);
                        oControlEnum = oCtl.Controls;
                        _setup.oCulture.TransWindowsControls(ref oControlEnum, _setup.oCulture.Language);									
                        _consoleDetail.DisplayObjectUpdate(_menu, _tool, oCtl, null);									
                        _setupApp._control = oCtl;
                        break;
                     }
                  case "SERIAL":
                     {
                        Agora.Setup.Serialisation oSD = _setup.getSerialisationObject(ref sErrorDescription);
                        if (sErrorDescription != "") { throw new Exception(sErrorDescription); }

                        // Three segments name a module; a fourth adds a sub-screen index.
                        if (tags.Length >= 3)
                        {
                           string sModule = tags[2];

                           if (tags.Length == 3)
                           {
                              // A module node with children shows the blank panel and leaves its
                              // child nodes to open the screens; a leaf module opens sub-screen 1
                              // directly.
                              if (this.ChildCount() > 0)
                              {
                                 _consoleDetail.DisplayObjectUpdate(_menu, _tool, _blankControl, null);									
                                 _setupApp._control = _blankControl;
                              }
                              else
                              {
                                 Agora.Setup.ctlSerialisation oCtl = new Agora.Setup.ctlSerialisation(oSD, _setup, ref sErrorDescription);
                                 if (sErrorDescription != "") { throw new Exception(sErrorDescription); }
                                 // The module and sub-screen are selected on the new control
                                 // before it is translated and shown.
                                 oCtl.setModule(sModule, iSubScreenIndex, false, ref sErrorDescription);
                                 if (sErrorDescription != "") { throw new Exception(sErrorDescription); }

                                 oControlEnum = oCtl.Controls;
                                 _setup.oCulture.TransWindowsControls(ref oControlEnum, _setup.oCulture.Language);									
                                 _consoleDetail.DisplayObjectUpdate(_menu, _tool,  oCtl, null);									
                                 _setupApp._control = oCtl;
                              }
                           }
                           else if (tags.Length == 4)
                           {
                              // Throws FormatException or OverflowException unless the last
                              // segment fits a short, which the outer catch reports before showing
                              // the blank panel.
                              iSubScreenIndex = Convert.ToInt16(tags[3]);
                              Agora.Setup.ctlSerialisation oCtl = new Agora.Setup.ctlSerialisation(oSD, _setup, ref sErrorDescription);
                              if (sErrorDescription != "") { throw new Exception(sErrorDescription); }
                              oCtl.setModule(sModule, iSubScreenIndex, false, ref sErrorDescription);
                              if (sErrorDescription != "") { throw new Exception(sErrorDescription); }

                              oControlEnum = oCtl.Controls;
                              _setup.oCulture.TransWindowsControls(ref oControlEnum, _setup.oCulture.Language);									
                              _consoleDetail.DisplayObjectUpdate(_menu, _tool, oCtl, null);									
                              _setupApp._control = oCtl;
                           }
                        }
                        else
                        {
					   // Reached by "SETUP/SERIAL" itself; five or more segments match neither
					   // branch above and leave the pane unchanged.
					   _consoleDetail.DisplayObjectUpdate(_menu,_tool, _blankControl, null);					
                           _setupApp._control = _blankControl;
                        }

                        break;
                     }

                  case "ALLOCATION":
                     {
                        Agora.Setup.UserAllocation oUA = _setup.getUserAllocationObject(ref sErrorDescription);
                        if (sErrorDescription != "") { throw new Exception(sErrorDescription); }

                        // Four segments are "SETUP/ALLOCATION/user/app"; five add a sub-screen
                        // before the app: "SETUP/ALLOCATION/user/sub/app". Any other length (the
                        // top node, a product) shows the blank panel, as the setup's own window does.
                        if (tags.Length == 4)
                        {
                           // Only a leaf node opens the allocation screen; a four-segment node
                           // with children leaves the pane unchanged.
                           if (this.ChildCount() == 0)
                           {
                              string username = tags[2];
                              Agora.Engine.csEngineConstants.LS_APPLICATION iApp = Agora.Engine.csEngineConstants.LS_APPLICATION.IS_NONE;
                              // The last segment is parsed as an integer and cast to
                              // LS_APPLICATION; a non-numeric value throws FormatException into
                              // the catch block.
                              if (tags.Length == 4) iApp = (Agora.Engine.csEngineConstants.LS_APPLICATION)Convert.ToInt32(tags[3]);
                              Agora.Setup.ctlUserAllocation oCtl = new Agora.Setup.ctlUserAllocation(oUA, ref sErrorDescription);
                              if (sErrorDescription != "") { throw new Exception(sErrorDescription); }
                              // The four-segment form keeps the default sub-screen 1.
                              oCtl.setInitialSelection(username, iSubScreenIndex, iApp);

                              oControlEnum = oCtl.Controls;
                              _setup.oCulture.TransWindowsControls(ref oControlEnum, _setup.oCulture.Language);									
                              _consoleDetail.DisplayObjectUpdate(_menu, _tool, oCtl, null);									
                              _setupApp._control = oCtl;
                           }
                        }
                        else if (tags.Length == 5)
                        {
                           string username = tags[2];
                           Agora.Engine.csEngineConstants.LS_APPLICATION iApp = Agora.Engine.csEngineConstants.LS_APPLICATION.IS_NONE;
                           // For example, "SETUP/ALLOCATION/user1/2/5" gives user "user1",
                           // sub-screen 2 and application value 5.
                           iApp = (Agora.Engine.csEngineConstants.LS_APPLICATION)Convert.ToInt32(tags[4]);
                           // The value is read as Int32 and then cast, so a number outside the
                           // short range is truncated by the cast rather than rejected.
                           iSubScreenIndex = (short)Convert.ToInt32(tags[3]);
                           Agora.Setup.ctlUserAllocation oCtl = new Agora.Setup.ctlUserAllocation(oUA, ref sErrorDescription);
                           if (sErrorDescription != "") { throw new Exception(sErrorDescription); }
                           oCtl.setInitialSelection(username, iSubScreenIndex, iApp);

                           oControlEnum = oCtl.Controls;
                           _setup.oCulture.TransWindowsControls(ref oControlEnum, _setup.oCulture.Language);									
                           _consoleDetail.DisplayObjectUpdate(_menu, _tool, oCtl, null);									
                           _setupApp._control = oCtl;
                        }
                        else
                        {
                           _consoleDetail.DisplayObjectUpdate(_menu, _tool, _blankControl, null);
                           _setupApp._control = _blankControl;
                        }
                        break;
                     }

                  // The logging object is fetched for every GENERAL tag, so its failure blanks the
                  // pane even for entries that display nothing.
                  case "GENERAL":
                     {
                        Agora.Setup.Logging oGen = _setup.getLoggingObject(ref sErrorDescription);
                        if (sErrorDescription != "") { throw new Exception(sErrorDescription); }

                        if (tags.Length == 3)
                        {
                           // Only "LoggingDetails" replaces the pane; "Help", "ClientSetup" and
                           // any other name leave the previous control displayed.
                           switch (tags[2])
                           {
                              case "Help":
                                 {
                                    break;
                                 }
                              case "ClientSetup":
                                 {
                                    // Builds a new engine instance just to open the client setup
                                    // window; the detail pane and _control stay as they were.
                                    Agora.Engine.csAgora oAgoraEngine = new Agora.Engine.csAgora();
                                    oAgoraEngine.Engine.System.ClientSetupWindow();
                                    break;
                                 }
                              case "LoggingDetails":
                                 {
                                    // The logging control is told whether the console is running
                                    // on Mono.
                                    Agora.Setup.ctlLoggingDetails oCtl = new Agora.Setup.ctlLoggingDetails(oGen, _consoleApp.IsRunningOnMONO());
                                    oControlEnum = oCtl.Controls;
                                    _setup.oCulture.TransWindowsControls(ref oControlEnum, _setup.oCulture.Language);									
                                    _consoleDetail.DisplayObjectUpdate(_menu, _tool, oCtl, null);									
                                    _setupApp._control = oCtl;
                                    break;
                                 }
                              default:
                                 {
                                    break;
                                 }
                           }
                        }
                        else if (tags.Length == 4)
                        {
                           // Four-segment GENERAL tags are matched on their fourth segment;
                           // neither listed name nor any other value changes the pane.
                           switch (tags[3])
                           {
                              case "VisionInformation":
                                 {
                                    break;
                                 }
                              case "VisionSetupHelp":
                                 {
                                    break;
                                 }
                           }
                        }

                        break;
                     }
                  // An unrecognised area name shows the blank panel.
                  default:
                     {
                        _consoleDetail.DisplayObjectUpdate(_menu,_tool, _blankControl, null);					
                        _setupApp._control = _blankControl;
                        break;
                     }
               }
            }
         }
         catch (Exception ex)
         {
            // A failed setup call, parse or translation ends here; the pane and _control are both
            // reset to the blank panel so that they stay in step.
            MessageBox.Show(ex.Message);
            _consoleDetail.DisplayObjectUpdate(_menu, _tool, _blankControl, null);
            _setupApp._control = _blankControl;
         }
      }

      /// <summary>
      /// Respond to object requests to change the icon displayed in the treenode.
      /// </summary>
      public override void UpdateIconIndex()
      {
      }

	  /// <summary>
	  /// Is it possible to drop onto this group in the tree
	  /// </summary>
	  /// <param name="DraggedNode">The actual item being dragged</param>
	  /// <returns>Indication of drop status</returns>
	  public override bool IsDropAllowed(TreeNodeExtender DraggedNode)
	  {
		 // Setup nodes never accept a dropped node, whether or not a target is given.
		 return (false);
	  }

	  public override bool IsDropAllowedWithoutTarget()
	  {
		 return (false);
	  }	}
}
