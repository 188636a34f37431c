/*
 * Shows and applies the alias settings that exist only for IASSettings in a property tree.
 * AddSpecificProperties adds one row per setting with its current value and keeps the certificate
 * row so that OnDriverChanged can show it only for the Microsoft SQL Server driver. When a row is
 * edited, ValidatePropertyValue writes the new value back to the settings, selected by row type.
 */
using System;
using Torvodex.Olap.ObjectModel;
using Torvodex.Reporting.Controls;
using Torvodex.Reporting.DatabaseInterfaces;
using Torvodex.Reporting.Forms.Resources;
using OlapProviderType = Torvodex.Reporting.DatabaseInterfaces.ProviderDriver;

namespace Torvodex.Reporting.Forms.EditDatabaseAlias
{
	internal class AdvancedSettingsAS : AdvancedSettings
	{
		/// <summary>
		/// Set in AddSpecificProperties; OnDriverChanged dereferences it, so it must run after the
		/// properties have been added.
		/// </summary>
		private Torvodex.ListControls.ITreeNodeExt2 nodeCertificate;

		public AdvancedSettingsAS(Torvodex.Reporting.Common.IApplicationConnection appConnection, Torvodex.Olap.ObjectModel.IDatabaseAlias alias, Torvodex.ListControls.ListDocTree document)
			: base(appConnection, alias, document)
		{
		}

		public override void OnDriverChanged(OlapProviderType driver)
		{
			nodeCertificate.Visible = driver == OlapProviderType.Microsoft_SQL_Server;
		}

		protected override void AddSpecificProperties(Torvodex.ListControls.ITreeNodeExt2 parent)
		{
			AddProperty(parent, AdvancedSettingsType.CommandTimeout, Torvodex.Reporting.Forms.Resources.Strings.EDA_Settings_CommandTimeout, Settings.CommandTimeOut);
			// Enum rows display each value through its Caption extension.
			AddEnumProperty<UniqueNameStyleType>(parent, AdvancedSettingsType.UniqueNameStyle, Torvodex.Reporting.Forms.Resources.Strings.EDA_Settings_AS2K_UniqueNameStyle, Settings.UniqueNameStyle, (UniqueNameStyleType v) => v.Caption(), UniqueNameStyleType.Unknown);
			AddBoolProperty(parent, AdvancedSettingsType.ExposePlaceHolderMember, Torvodex.Reporting.Forms.Resources.Strings.EDA_Settings_AS2K_ExposePlaceHolderMember, Settings.ExposePlaceHolderMembers);
			AddEnumProperty<ExecutionLocationType>(parent, AdvancedSettingsType.ExecutionLocation, Torvodex.Reporting.Forms.Resources.Strings.EDA_Settings_AS2K_ExecutionLocation, Settings.ExecutionLocation, (ExecutionLocationType v) => v.Caption(), ExecutionLocationType.Unknown);
			AddProperty(parent, AdvancedSettingsType.LanguageIdentifier, Torvodex.Reporting.Forms.Resources.Strings.EDA_Settings_LanguageIdentifier, Settings.LanguageIdentifier);
			AddBoolProperty(parent, AdvancedSettingsType.KeepAlive, Torvodex.Reporting.Forms.Resources.Strings.EDA_Settings_KeepAlive, base.Settings.KeepConnectionAlive);
			AddEnumProperty<ASVersion>(parent, AdvancedSettingsType.ASProviderVersion, Torvodex.Reporting.Forms.Resources.Strings.EDA_Setting_AS_ProviderVersion, Settings.ASVersion, (ASVersion v) => v.Caption(), null);
			nodeCertificate = AddBoolProperty(parent, AdvancedSettingsType.AcceptSelfCertificate, Torvodex.Reporting.Forms.Resources.Strings.EDA_Settings_AcceptSelfCertificate, Settings.AcceptSelfSignedCertificate);
		}

		/// <summary>
		/// Returns true once the value is stored. Any type without a case here, such as KeepAlive,
		/// returns false and leaves Settings unchanged.
		/// </summary>
		protected override bool ValidatePropertyValue(Torvodex.ListControls.ITreeNodeExt2 node, AdvancedSettingsType type, object newValue)
		{
			switch (type)
			{
			case AdvancedSettingsType.CommandTimeout:
				// Text rows are parsed with int.Parse, which throws on non-numeric or out-of-range
				// input.
				Settings.CommandTimeOut = int.Parse((string)newValue);
				break;
			case AdvancedSettingsType.UniqueNameStyle:
				// Combo rows pass the selected index, which ComboItem maps back to the stored
				// value.
				Settings.UniqueNameStyle = node.ComboItem<UniqueNameStyleType>(1, (int)newValue);
				break;
			case AdvancedSettingsType.ExposePlaceHolderMember:
				Settings.ExposePlaceHolderMembers = node.ComboItem<bool>(1, (int)newValue);
				break;
			case AdvancedSettingsType.ExecutionLocation:
				Settings.ExecutionLocation = node.ComboItem<ExecutionLocationType>(1, (int)newValue);
				break;
			case AdvancedSettingsType.LanguageIdentifier:
				Settings.LanguageIdentifier = int.Parse((string)newValue);
				break;
			case AdvancedSettingsType.ASProviderVersion:
				Settings.ASVersion = node.ComboItem<ASVersion>(1, (int)newValue);
				break;
			case AdvancedSettingsType.AcceptSelfCertificate:
				Settings.AcceptSelfSignedCertificate = node.ComboItem<bool>(1, (int)newValue);
				break;
			default:
				return false;
			}
			return true;
		}

		/// <summary>
		/// Null when the base settings are not IASSettings.
		/// </summary>
		private IASSettings Settings
		{
			get
			{
				return base.Settings as IASSettings;
			}
		}
	}
}
