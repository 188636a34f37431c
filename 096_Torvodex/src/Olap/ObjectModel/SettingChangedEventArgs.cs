/*
 * Event data naming which OLAP subsystem setting changed. Handlers read the new value from the
 * callback themselves, since these args carry only the setting, chosen from three enum members.
 */
using System;
using AlnoLix.ObjectModel;    

namespace Torvodex.Olap.ObjectModel
{
    //Section of event
    public class SettingChangedEventArgs : EventArgs
    {
        public enum Setting
        {
            DatabaseCacheSize,
            MaximumListMemberCount,
            OlapServerDoNotDeleteOnZero
        }
          
        private Setting setting;
       
        public SettingChangedEventArgs(Setting _setting)
        {
            setting = _setting;
        }

        public Setting ChangedSetting
        {
            get { return setting; }
        }
    }
}
