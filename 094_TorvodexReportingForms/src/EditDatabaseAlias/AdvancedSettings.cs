using System;
using Torvodex.ListControls;
using Torvodex.Olap.ObjectModel;
using Torvodex.Reporting.Common;
using Torvodex.Reporting.DatabaseInterfaces;
using Torvodex.Reporting.Forms.Resources;

namespace Torvodex.Reporting.Forms.EditDatabaseAlias
{
    /// <summary>
    /// The advanced settings of a database alias as rows of a property tree: column 0 the caption,
    /// column 1 the value. Each row keeps its setting type in UserData; a value edited in column 1
    /// goes to ValidatePropertyValue and, where accepted, to OnPropertyValueChanged.
    /// </summary>
    internal abstract class AdvancedSettings
    {
        private readonly IApplicationConnection appConnection;
        private readonly IDatabaseAlias alias;
        private readonly ListDocTree document;

        protected AdvancedSettings(IApplicationConnection appConnection, IDatabaseAlias alias, ListDocTree document)
        {
            this.appConnection = appConnection;
            this.alias = alias;
            this.document = document;
        }

        /// <summary>The settings of the alias being edited.</summary>
        protected IDatabaseAliasSettings Settings
        {
            get
            {
                IRelationalDatabaseAlias withSettings = alias as IRelationalDatabaseAlias;
                return withSettings != null ? withSettings.Settings : alias as IDatabaseAliasSettings;
            }
        }

        protected ListDocTree Document
        {
            get { return document; }
        }

        /// <summary>Fills the tree with the settings of this kind of alias.</summary>
        public void Fill()
        {
            AddSpecificProperties(document.RootNode);
        }

        /// <summary>Takes a value edited in a row; false where the row or value is not accepted.</summary>
        public bool SetPropertyValue(ITreeNodeExt2 node, object newValue)
        {
            if (!(node.UserData is AdvancedSettingsType))
            {
                return false;
            }
            AdvancedSettingsType type = (AdvancedSettingsType)node.UserData;
            if (!ValidatePropertyValue(node, type, newValue))
            {
                return false;
            }
            OnPropertyValueChanged(node, type);
            return true;
        }

        public abstract void OnDriverChanged(ProviderDriver driver);

        protected abstract void AddSpecificProperties(ITreeNodeExt2 parent);

        protected abstract bool ValidatePropertyValue(ITreeNodeExt2 node, AdvancedSettingsType type, object newValue);

        protected virtual void OnPropertyValueChanged(ITreeNodeExt2 node, AdvancedSettingsType type)
        {
        }

        protected ITreeNodeExt2 AddProperty(ITreeNodeExt2 parent, AdvancedSettingsType type, string caption, object value)
        {
            ITreeNodeExt node = parent.AddChild(caption, new string[] { Convert.ToString(value) }, false, -1, type);
            return (ITreeNodeExt2)node;
        }

        protected ITreeNodeExt2 AddBoolProperty(ITreeNodeExt2 parent, AdvancedSettingsType type, string caption, bool value)
        {
            ITreeNodeExt2 node = AddProperty(parent, type, caption, value ? Strings.Common_Yes : Strings.Common_No);
            node.SetComboItems(1, new object[] { true, false }, new string[] { Strings.Common_Yes, Strings.Common_No });
            return node;
        }

        /// <summary>A row whose value is picked from the enum's values (but the one left out).</summary>
        protected ITreeNodeExt2 AddEnumProperty<T>(ITreeNodeExt2 parent, AdvancedSettingsType type, string caption, T value, Func<T, string> getCaption, T? leftOut)
            where T : struct
        {
            ITreeNodeExt2 node = AddProperty(parent, type, caption, getCaption(value));
            System.Collections.Generic.List<object> values = new System.Collections.Generic.List<object>();
            System.Collections.Generic.List<string> captions = new System.Collections.Generic.List<string>();
            foreach (T item in Enum.GetValues(typeof(T)))
            {
                if (leftOut.HasValue && leftOut.Value.Equals(item))
                {
                    continue;
                }
                values.Add(item);
                captions.Add(getCaption(item));
            }
            node.SetComboItems(1, values.ToArray(), captions.ToArray());
            return node;
        }
    }
}

namespace Torvodex.Reporting.Forms.EditDatabaseAlias
{
    /// <summary>
    /// The values behind a combo column of a settings row: the row shows captions, an edit hands
    /// back the index of the caption picked, and ComboItem gives the value at that index.
    /// </summary>
    internal static class ComboItemExtensions
    {
        private static readonly System.Runtime.CompilerServices.ConditionalWeakTable<ITreeNodeExt2, System.Collections.Generic.Dictionary<int, object[]>> items =
            new System.Runtime.CompilerServices.ConditionalWeakTable<ITreeNodeExt2, System.Collections.Generic.Dictionary<int, object[]>>();

        public static void SetComboItems(this ITreeNodeExt2 node, int columnID, object[] values, string[] captions)
        {
            items.GetOrCreateValue(node)[columnID] = values;
            node.SetColumnType(columnID, ColumnType.Combo);
            node.SetComboItems(columnID, captions);
        }

        public static T ComboItem<T>(this ITreeNodeExt2 node, int columnID, int index)
        {
            object[] values = items.GetOrCreateValue(node)[columnID];
            return (T)values[index];
        }
    }
}
