// Stand-in for the LansaRio Security framework's sign-on (LansaRio.Security.Common): the parameters
// of a sign-on, its outcome, and the users that the security service signs on with their passwords.
// There is no sign-in form here: an interactive sign-on is the automatic one of the Windows user.
using System;
using System.Collections.Generic;
using System.Text;

namespace LansaRio.Security.Common
{
    /// <summary>The outcome's status; Cancelled (101) is the user closing the sign-in form.</summary>
    public enum AuthenticationStatus { Authenticated = 0, Refused = 100, Cancelled = 101 }

    /// <summary>Who signs on: a user name and password, or (interactive) the Windows user.</summary>
    public class AuthenticationParameters
    {
        public string UserName { get; private set; }
        public string Password { get; private set; }
        public bool Interactive { get; private set; }
        public bool AllowInteraction { get; set; }

        public static AuthenticationParameters CreateServiceParameters(string userName, string password)
        {
            return new AuthenticationParameters { UserName = userName, Password = password };
        }

        public static AuthenticationParameters CreateInteractiveParameters()
        {
            return new AuthenticationParameters { UserName = Environment.UserName, Interactive = true, AllowInteraction = true };
        }
    }

    /// <summary>The outcome of a sign-on: the user where it was authenticated.</summary>
    public class AuthenticationInfo
    {
        public AuthenticationInfo(User user, AuthenticationStatus status)
        {
            User = user;
            Status = status;
        }

        public bool Authenticated { get { return Status == AuthenticationStatus.Authenticated; } }
        public AuthenticationStatus Status { get; private set; }
        public User User { get; private set; }
    }

    /// <summary>The users known to the security service, each with its password's salted hash.</summary>
    public class GlobalUsers
    {
        public static readonly GlobalUsers Instance = new GlobalUsers();

        private readonly Principals<User> _users = new Principals<User>();
        private readonly Dictionary<SecurityId, byte[]> _passwords = new Dictionary<SecurityId, byte[]>();

        public Principals<User> Users { get { return _users; } }

        public void AddUser(User user, string password)
        {
            lock (_users)
            {
                if (_users.Contains(user.Id)) _users.Remove(user.Id);
                _users.Add(user);
                _passwords[user.Id] = PasswordHash(user, password);
            }
        }

        /// <summary>
        /// Signs on the user of that name (case ignored): with its password, or, interactive, the
        /// Windows user without one; where none fits, refused, or cancelled if a form was allowed.
        /// </summary>
        public AuthenticationInfo Authenticate(AuthenticationParameters parameters)
        {
            lock (_users)
            {
                foreach (User user in _users)
                {
                    if (!string.Equals(user.Name, parameters.UserName, StringComparison.OrdinalIgnoreCase)) continue;
                    if (parameters.Interactive || Convert.ToBase64String(PasswordHash(user, parameters.Password)) == Convert.ToBase64String(_passwords[user.Id]))
                        return new AuthenticationInfo(user, AuthenticationStatus.Authenticated);
                }
            }
            bool cancelled = parameters.Interactive && parameters.AllowInteraction;
            return new AuthenticationInfo(null, cancelled ? AuthenticationStatus.Cancelled : AuthenticationStatus.Refused);
        }

        private static byte[] PasswordHash(User user, string password)
        {
            return Hasher.Hash(user.Id.AsGuid().ToByteArray(), Encoding.UTF8.GetBytes(password ?? ""));
        }
    }
}
