/*
 * Exposes typed Url, Username and Password properties over the url, username and password keys of
 * DbConnectionStringBuilder. Its key lookup ignores case, so the built string uses keys the
 * connection parser recognises.
 */
using System.Data.Common;

namespace Agora.DataProvider.V20
{
    public class LsAgConnectionStringBuilder20 : DbConnectionStringBuilder
    {
        public string Url
        {
            get { return (string)this["url"]; }
            set { this["url"] = value; }
        }

        public string Username
        {
            get { return (string)this["username"];  }
            set { this["username"] = value; }
        }

        public string Password
        {
            get { return (string)this["password"];  }
            set { this["password"] = value; }
        }

    }
}
