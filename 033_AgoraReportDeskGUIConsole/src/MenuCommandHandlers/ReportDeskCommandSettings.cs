using System;
using System.Windows.Forms;
using Agora.ReportDesk.GUI.Console.Forms;
using Agora.ReportDesk.Common;
using Agora.ReportDesk.Data;
using Agora.Console;
using Agora.Engine;
using Agora.Portal.Tokenizer;
using Agora.Console.Configuration;

namespace Agora.ReportDesk.GUI.Console.MenuCommandHandlers
{
   //This class will handle the settings command.
   public sealed class ReportDeskCommandSettings : Command
   {
      //Make the command id accesable from outside of this class
      public const string CommandID = "EditSettings";
        /// <summary>
        /// This is the untranslated key; the constructor passes the same key through TransMes for
        /// the menu text.
        /// </summary>
        public const string CommandText = "@SETTINGS &S";

      //The reportdesk console
      private ReportDeskConsole _console;

      //Constructor takes in the Console
      public ReportDeskCommandSettings(ReportDeskConsole console)
         : base(console.oAgora.Culture.TransMes("@SETTINGS &S"))
      {
         _console = console;

         ID = CommandID;
      }

      //Governs what should happen when the command executes
      public override bool Execute()
      {
         try
         {
             // The dialog is modal, so this blocks until the settings form closes; closing it by
             // any means still returns true.
             ReportDeskSettingsDisplay dispSet = new ReportDeskSettingsDisplay(_console);
             dispSet.ShowDialog();

            return true;
         }
         catch (Exception ex)
         {
            // Errors are shown but still return true, so the caller treats the command as handled
            // either way.
            MessageBox.Show(ex.Message,ReportDeskCommon.ReportDeskTitle
               ,MessageBoxButtons.OK,MessageBoxIcon.Error);
            return true;
         }
      }
   }
}
