/*
 * Turns a string property into an exclusive drop-down whose choices are the profile codes from the
 * edited user's configuration.
 */
using System.Collections.Generic;
using System.ComponentModel;
using Agora.Engine;
using Agora.Gateway;

namespace Agora.Setup.UserWrapper
{
    class UserProfileTypeConverter : StringConverter
    {
        public override bool GetStandardValuesSupported(ITypeDescriptorContext context)
        {
            return true;
        }

        public override bool GetStandardValuesExclusive(ITypeDescriptorContext context)
        {
            // Exclusive, so only codes from the list can be entered.
            return true;
        }

        public override TypeConverter.StandardValuesCollection GetStandardValues(ITypeDescriptorContext context)
        {
            //获取上下文实例

            UserItemWrapper stu = ((UserItemWrapper[])context.Instance)[0];

            // context.Instance is cast to an array of UserItemWrapper, and only the first
            // element's configuration supplies the list.
            csDtoUserProfileItem[] profiles = stu._config.getUserProfileList();

            List<string> list = new List<string>();

            for (int i = 0; i < profiles.Length; i++)
            {
                list.Add(profiles[i].Code);
            }
            return new StandardValuesCollection(list);

        }
    }
}
