// Stand-in for the LansaRio Security framework's principals (LansaRio.Security.Common): ids,
// users with their properties and identities, groups, the global group registry.
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using LansaRio.Common.Util.Id;

namespace LansaRio.Security.Common
{
    /// <summary>The id of a user, group or property container (a Guid).</summary>
    public class SecurityId : AbstractId
    {
        public SecurityId() { }
        public SecurityId(string key) : base(key) { }

        public static bool operator ==(SecurityId a, SecurityId b)
        {
            return ReferenceEquals(a, null) ? ReferenceEquals(b, null) : a.Equals(b);
        }

        public static bool operator !=(SecurityId a, SecurityId b)
        {
            return !(a == b);
        }

        public override bool Equals(object obj) { return base.Equals(obj); }
        public override int GetHashCode() { return base.GetHashCode(); }
    }

    /// <summary>A user or a group: an id and a name.</summary>
    public abstract class Principal
    {
        protected Principal(SecurityId id) { Id = id; }
        public SecurityId Id { get; private set; }
        public string Name { get; set; }
    }

    /// <summary>Principals found by their id.</summary>
    public class Principals<T> : KeyedCollection<SecurityId, T> where T : Principal
    {
        protected override SecurityId GetKeyForItem(T item) { return item.Id; }
    }

    /// <summary>Marks a provider's view onto a user's properties.</summary>
    public interface IUserIdentity { }

    /// <summary>Identities of one user, found by their type.</summary>
    public class UserIdentities : List<IUserIdentity>
    {
        public IUserIdentity this[Type type]
        {
            get { return Find(type.IsInstanceOfType); }
        }
    }

    /// <summary>A user: its property values and the identities that the user providers add.</summary>
    public class User : Principal
    {
        internal readonly Dictionary<string, string> Values = new Dictionary<string, string>();

        public User(SecurityId id, string name) : base(id) { Name = name; }

        public UserIdentities Identities { get; } = new UserIdentities();

        /// <summary>The user's properties by name.</summary>
        public UserProperties Properties { get { return new UserProperties(this); } }

        public void Add(IUserIdentity identity) { Identities.Add(identity); }
    }

    public class UserProperties
    {
        private readonly User _user;
        internal UserProperties(User user) { _user = user; }
        public Property this[string name] { get { return new Property(_user, new UserPropertyTemplate(name)); } }
    }

    /// <summary>A group of users.</summary>
    public class UserGroup : Principal
    {
        private readonly HashSet<SecurityId> _members = new HashSet<SecurityId>();

        public UserGroup(SecurityId id) : base(id) { }

        public string Description { get; set; }
        public bool CanParent { get; set; }

        /// <summary>Makes the user a member (the security service's part).</summary>
        public void Add(User user) { _members.Add(user.Id); }

        public bool Includes(ISecurityService service, User user)
        {
            return user != null && _members.Contains(user.Id);
        }
    }

    /// <summary>The groups known to the security service, the user-admin group among them.</summary>
    public class GlobalUserGroups
    {
        public static readonly SecurityId USER_ADMIN_GROUP_GUID = new SecurityId();
        public static readonly GlobalUserGroups Instance = new GlobalUserGroups();

        private readonly Principals<UserGroup> _groups = new Principals<UserGroup>();

        private GlobalUserGroups()
        {
            AddUserGroup(new UserGroup(USER_ADMIN_GROUP_GUID) { Name = "User Administrators", Description = "User Administrators", CanParent = true });
        }

        public Principals<UserGroup> UserGroups { get { return _groups; } }

        public void AddUserGroup(UserGroup group)
        {
            if (_groups.Contains(group.Id)) _groups.Remove(group.Id);
            _groups.Add(group);
        }
    }
}
