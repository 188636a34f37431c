/*
 * Returns, through explicit interface members, the fixed strings the console uses to load the
 * setup module: the assembly and icon paths, the tree's display name, an internal name and the
 * type to create.
 */
#region Using Directives

using System;

#endregion

namespace Agora.Console.Setup
{
   /// <summary>
   /// Describes how the console loads the setup module.
   /// </summary>
   public class VisionConsoleSetupFileDetail : IVisionConsoleSetupFileDetail
   {
      #region IVisionConsoleSetupFileDetail Members

      string IVisionConsoleSetupFileDetail.AssemblyFile
      {
         get
         {
            return "%LsAgSetupDLLFolder%\\Agora.Console.Setup.dll";
         }
      }

      string IVisionConsoleSetupFileDetail.ConsoleTreeDisplayName
      {
         get
         {
            return "@SETUP";
         }
      }

      string IVisionConsoleSetupFileDetail.ConsoleTreeIconFile
      {
         get
         {
            return "%LsAgSetupDLLFolder%\\Setup.ico";
         }
      }

      string IVisionConsoleSetupFileDetail.NameInternal
      {
         get
         {
            return "VSetup";
         }
      }

      string IVisionConsoleSetupFileDetail.TypeName
      {
         get
         {
            // Names the SetupApplication class, which SetupTreeItem casts its application object
            // to.
            return "Agora.Console.Setup.SetupApplication";
         }
      }

      #endregion

      #region VisionConsoleSetupFileDetail

      public VisionConsoleSetupFileDetail()
      {
      }

      #endregion

   }
}
