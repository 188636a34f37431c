using System;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Windows.Forms;
using LansaRio.Security.Common;
using LansaRio.Security.Common.PlugIn;

namespace LansaRio.Security.PlugIns.VisionAgora.Example
{
    /// <summary>
    /// Plays the security service's part for the Vision/Agora user provider: loads the plug-in,
    /// lists the groups with their settings pages, then opens the Vision page of a user (the first
    /// argument, default "anna") and prints the Agora user that the user is mapped to.
    /// </summary>
    internal static class Program
    {
        [STAThread]
        private static int Main(string[] args)
        {
            string Dll = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LansaRio.Security.PlugIns.VisionAgora.dll");
            foreach (Type T in Assembly.LoadFrom(Dll).GetTypes().Where(t => typeof(BaseUserProvider).IsAssignableFrom(t) && !t.IsAbstract))
            {
                Activator.CreateInstance(T);
            }
            var Admin = new User(new SecurityId(), "admin");
            GlobalUserGroups.Instance.UserGroups[GlobalUserGroups.USER_ADMIN_GROUP_GUID].Add(Admin);
            var Service = new SecurityService(Admin);
            var User = new User(new SecurityId(), args.Length > 0 ? args[0] : "anna");
            foreach (BaseUserProvider Provider in UserProviders.Instance.Providers)
            {
                Provider.Initialize(Service);
                Provider.AddIdentities(User);
                Console.WriteLine("Provider " + Provider.GetType().FullName + " (" + Provider.ProviderResPrefix + ")");
            }
            Console.WriteLine("Groups:");
            foreach (UserGroup Group in GlobalUserGroups.Instance.UserGroups)
            {
                var Pages = UserProviders.Instance.Providers.SelectMany(p => p.GetGroupSettingsCategories(Group)).Select(c => c.Name);
                Console.WriteLine("  " + Group.Id + "  " + Group.Name + "  pages: " + string.Join(", ", Pages));
            }

            Application.EnableVisualStyles();
            foreach (IUserSettingsCategory Page in UserProviders.Instance.Providers.SelectMany(p => p.GetUserSettingsCategories(User)))
            {
                // The page is for members of its group.
                GlobalUserGroups.Instance.UserGroups[Page.RequiredUserGroup].Add(User);
                var Host = new Form { Text = Page.Name + " - " + User.Name, Width = 520, Height = 420 };
                var Panel = (Control)Page.EditPanel(User, Service, null);
                Host.Controls.Add(Panel);
                // Closing the window saves the page.
                Host.FormClosing += (s, e) => Page.Update(User);
                Application.Run(Host);
            }
            Console.WriteLine("User " + User.Name + " maps to Agora user: " + (User.Properties[VisionAgoraUserIdentityName].Value ?? "(none)"));
            Service.Close();
            return 0;
        }

        private const string VisionAgoraUserIdentityName = "vision.user.userID";
    }
}
