namespace  Agora.Setup.UserRemoteWrapper
{
    using System;
    using System.ComponentModel;
    using System.Collections.Generic;
    using Agora.Engine;

    /// <summary>
    /// Offers the names of the existing groups as a fixed drop-down list.
    /// </summary>
    internal class UserRemoteGroupItemTypeConverter : StringConverter
    {
        public UserRemote _remoteUser;

        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override bool GetStandardValuesExclusive(ITypeDescriptorContext context)
        {
            // Only values from the list can be chosen; free text is refused.
            return true;
        }

        public override StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            string error = "";

            // Assumes the editor's selection is an array of UserRemoteItemWrapper and reads the
            // groups through the first one; the error text from the call is not checked.
            csDtoUserRemoteSecGroupItem[] items = ((UserRemoteItemWrapper[])context.Instance)[0]._remote.getRemoteGroupList(ref error);
            List<String> collection = new List<string>();

            for (int i = 0; i < items.Length; i++)
            {
                collection.Add(items[i].Code);
            }

            return new StandardValuesCollection(collection);
        }
    }
}
