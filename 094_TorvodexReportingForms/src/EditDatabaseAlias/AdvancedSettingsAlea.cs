/*
 * Builds the driver-specific rows of an advanced-settings tree for a settings object exposed as
 * IAleaSettings. AddSpecificProperties creates the rows and keeps four of them in fields.
 * OnDriverChanged shows or hides those four rows according to the driver. ValidatePropertyValue
 * writes an edited value back into Settings, and OnPropertyValueChanged then adjusts the port when
 * Secured flips. The fields are assigned only in AddSpecificProperties, so the other methods rely
 * on it having run first.
 */
using System;
using System.Windows.Forms;
using Torvodex.Reporting.Common;
using Torvodex.Olap.ObjectModel;
using Torvodex.ListControls;
using Torvodex.Reporting.Controls;
using Torvodex.Reporting.DatabaseInterfaces;
using Torvodex.Reporting.Forms.Resources;
using Torvodex.Common.Tools;
using AlnoLix.Tools;

namespace Torvodex.Reporting.Forms.EditDatabaseAlias
{
  class AdvancedSettingsAlea : AdvancedSettings
  {
    #region members

    /// <summary>
    /// These are the rows whose visibility depends on the driver; the language identifier row is
    /// not kept because OnDriverChanged never changes it.
    /// </summary>
    private ITreeNodeExt2 nodeKeepAlive, nodeCertificate, nodePort, nodeSecured;

    #endregion

    #region constructor

    public AdvancedSettingsAlea(IApplicationConnection appConnection, IDatabaseAlias alias, ListDocTree document) :
      base(appConnection, alias, document)
    {
    }

    #endregion

    #region methods

    public override void OnDriverChanged(ProviderDriver driver)
    {
      //disable options provided by a keep-alive thread since it doesn't make any sense
      nodeKeepAlive.Visible = driver != ProviderDriver.ALEA_IN_PROCESS;
      // Certificate, port and secured rows apply only to ALEA_OVER_TCP, so any other driver hides
      // all three.
      nodeCertificate.Visible = driver == ProviderDriver.ALEA_OVER_TCP;
      nodePort.Visible = driver == ProviderDriver.ALEA_OVER_TCP;
      nodeSecured.Visible = driver == ProviderDriver.ALEA_OVER_TCP;
    }

    protected override void AddSpecificProperties(ITreeNodeExt2 parent)
    {
      nodeSecured = AddBoolProperty(parent, AdvancedSettingsType.Secured,
        Strings.EDA_Settings_Secured, Settings.Secured);
      nodePort = AddProperty(parent, AdvancedSettingsType.Port, Strings.EDA_Settings_Port, Settings.Port);

      nodeKeepAlive = AddBoolProperty(parent, AdvancedSettingsType.KeepAlive, Strings.EDA_Settings_KeepAlive,
        Settings.KeepConnectionAlive);
      nodeCertificate = AddBoolProperty(parent, AdvancedSettingsType.AcceptSelfCertificate,
        Strings.EDA_Settings_AcceptSelfCertificate, Settings.AcceptSelfSignedCertificate);

      AddProperty(parent, AdvancedSettingsType.LanguageIdentifier,
        Strings.EDA_Settings_LanguageIdentifier, Settings.LanguageIdentifier);
    }

    /// <summary>
    /// For bool rows newValue is an int, which ComboItem turns into the bool using column 1.
    /// Numeric rows are parsed with Int32.Parse, which throws on text that is not an integer. Any
    /// other type returns false without changing Settings.
    /// </summary>
    protected override bool ValidatePropertyValue(ITreeNodeExt2 node, AdvancedSettingsType type, object newValue)
    {
      switch (type)
      {
        case AdvancedSettingsType.LanguageIdentifier:
          Settings.LanguageIdentifier = Int32.Parse((string)newValue);
          break;
        case AdvancedSettingsType.AcceptSelfCertificate:
          Settings.AcceptSelfSignedCertificate = node.ComboItem<bool>(1, (int)newValue);
          break;
        case AdvancedSettingsType.Port:
          Settings.Port = Int32.Parse((string)newValue);
          break;
        case AdvancedSettingsType.Secured:
          Settings.Secured = node.ComboItem<bool>(1, (int)newValue);
          break;
        default:
          return false;
      }
      return true;
    }

    protected override void OnPropertyValueChanged(ITreeNodeExt2 node, AdvancedSettingsType type)
    {
      if (type == AdvancedSettingsType.Secured)
      {
        // Only the two default ports are swapped. For example, turning Secured on while Port
        // equals AleaPort sets AleaSecuredPort, and turning it off reverses that. A port set by
        // hand is left alone.
        if (Settings.Secured && Settings.Port == DatabaseAliasDefaults.AleaPort)
        {
          Settings.Port = DatabaseAliasDefaults.AleaSecuredPort;
        }
        else if (!Settings.Secured && Settings.Port == DatabaseAliasDefaults.AleaSecuredPort)
        {
          Settings.Port = DatabaseAliasDefaults.AleaPort;
        }
        // The port row's column 1 is rewritten so the tree shows the port, which may have just
        // changed.
        nodePort.SetColumnText(1, Settings.Port.ToString());
      }
    }
    #endregion

    #region properties

    IAleaSettings Settings
    {
      get
      {
        // The as cast yields null when the base settings are not IAleaSettings.
        return base.Settings as IAleaSettings;
      }
    }

    #endregion
  }
}
