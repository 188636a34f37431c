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

            // The editor's selection is a single UserRemoteItemWrapper or an array of them; the
            // groups are read through the first one; the error text from the call is not checked.
            UserRemoteItemWrapper wrapper = context.Instance as UserRemoteItemWrapper;
            if (wrapper == null)
                wrapper = (UserRemoteItemWrapper)((object[])context.Instance)[0];
            csDtoUserRemoteSecGroupItem[] items = wrapper._remote.getRemoteGroupList(ref error);
            List<String> collection = new List<string>();

            for (int i = 0; i < items.Length; i++)
            {
                collection.Add(items[i].Code);
            }

            return new StandardValuesCollection(collection);
        }
    }
}
