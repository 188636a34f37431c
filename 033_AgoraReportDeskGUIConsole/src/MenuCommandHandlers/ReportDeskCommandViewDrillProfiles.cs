using System;
using Agora.Console;
using Agora.ReportDesk.Documents;
using System.Windows.Forms;

namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers
{
   //This class will handle the view drill profiles command.
   public class ReportDeskCommandViewDrillProfiles : Command
   {
      //Make the command id accesable from outside of this class
      public const string CommandID = "ViewDrillProfiles";
      public const string CommandText = "Drill Profiles";

      //The reportdesk console
      private ReportDeskConsole _console;

      //Constructor takes in the Console
      public ReportDeskCommandViewDrillProfiles(ReportDeskConsole console) : base("Drill Profiles")
      {
         _console = console;

         ID = CommandID;
      }

      //Governs what should happen when the command executes
      public override bool Execute()
      {
         try
         {
            // The document handler is looked up by a fixed category rather than by the selected
            // node's category.
            ReportDeskBaseDocument doc = ReportDeskDocuments.getDocument(100150);

            // The selected node and the owner form are passed as an object array; their order must
            // match what the handler expects.
            doc.HandleDynamicFunction("Sticky Drill Maintenance Show", new object[]{_console.SelectedNode,_console.ConsoleDetails.FormOwner()},_console.User);

            return true;
         }
         catch (Exception ex)
         {
             // Unlike the other commands, a failure here returns false.
             MessageBox.Show(_console.ConsoleDetails.FormOwner(), ex.Message);
             return false;
         }
      }
   }
}
