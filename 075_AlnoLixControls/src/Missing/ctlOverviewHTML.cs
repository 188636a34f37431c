// Missing from the tree: the HTML overview control that frmListing hosts. It writes the listing of a
// repository item as an HTML page into a temporary file and shows that page's text. For a project it
// lists from the repository who is granted what: its roles with their members and permissions, and
// the permissions given to users and groups directly (limited to the given authorization objects
// where the caller gives them), or one authorization object's effective permissions on the item
// (through its roles and groups). Other items are listed with their name and type only.
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Text;
using System.Windows.Forms;
using AlnoLix.Tree;

namespace AlnoLix.Controls
{
	public class ctlOverviewHTML : UserControl
	{
		private readonly TextBox m_View = new TextBox();
		private string m_TempFile;

		public ctlOverviewHTML()
		{
			m_View.Multiline = true;
			m_View.ReadOnly = true;
			m_View.ScrollBars = ScrollBars.Both;
			m_View.Dock = DockStyle.Fill;
			this.Controls.Add(m_View);
		}

		/// <summary>IDs of the authorization objects the listing is limited to; null lists all.</summary>
		public ArrayList AuthObjectIDs { get; set; }

		/// <summary>The HTML of the last listing.</summary>
		public string Html { get; private set; }

		/// <summary>The roles (members, permissions) and the direct permissions of the item.</summary>
		public void DisplayList(object item)
		{
			StringBuilder body = new StringBuilder();
			Grants grants = Grants.Read(item);
			if (grants != null)
			{
				HashSet<Guid> limit = AuthObjectIDs == null ? null
					: new HashSet<Guid>(AuthObjectIDs.Cast<object>().Select(id => id is Guid ? (Guid)id : new Guid(Convert.ToString(id))));
				body.Append("<h2>Roles</h2><table><tr><th>Role</th><th>Members</th><th>Permissions</th></tr>");
				foreach (Role role in grants.Roles)
				{
					List<AuthorizationObject> members = role.Members.Where(m => limit == null || limit.Contains(m.ID)).ToList();
					if (limit != null && members.Count == 0)
						continue;
					body.Append("<tr><td>").Append(Encode(role.Name)).Append("</td><td>")
						.Append(Join(members.Select(NameOf))).Append("</td><td>")
						.Append(Join(role.Permissions.Select(p => p.Name))).Append("</td></tr>");
				}
				body.Append("</table><h2>Users and groups</h2><table><tr><th>User or group</th><th>Permissions</th></tr>");
				foreach (var direct in grants.Direct.Where(d => limit == null || limit.Contains(d.Key.ID)).GroupBy(d => d.Key.ID))
				{
					body.Append("<tr><td>").Append(Encode(NameOf(direct.First().Key))).Append("</td><td>")
						.Append(Join(direct.Select(d => d.Value.Name))).Append("</td></tr>");
				}
				body.Append("</table>");
			}
			Show(item, body.ToString());
		}

		/// <summary>The authorization object's effective permissions on each project of the repository.</summary>
		public void Display(object item)
		{
			StringBuilder body = new StringBuilder();
			AuthorizationObject authorizationObject = item as AuthorizationObject;
			if (authorizationObject != null)
			{
				foreach (Project project in authorizationObject.Root().Projects)
				{
					string permissions = Effective(Grants.Read(project), authorizationObject);
					if (permissions.Length > 0)
						body.Append("<h2>").Append(Encode(project.Name)).Append("</h2>").Append(permissions);
				}
			}
			Show(item, body.ToString());
		}

		/// <summary>The authorization object's effective permissions on the item.</summary>
		public void Display(object item, object authorizationObject)
		{
			Show(item, "<h2>" + Encode(NameOf(authorizationObject)) + "</h2>"
				+ Effective(Grants.Read(item), authorizationObject as AuthorizationObject));
		}

		/// <summary>
		/// The permissions the authorization object holds, itself or through its groups, directly or
		/// through the roles it or its groups are members of, each with what grants it.
		/// </summary>
		private static string Effective(Grants grants, AuthorizationObject authorizationObject)
		{
			if (grants == null || authorizationObject == null)
				return string.Empty;
			List<AuthorizationObject> holders = new List<AuthorizationObject> { authorizationObject };
			foreach (AuthorizationObject group in authorizationObject.GetEffectiveAuthorizationGroups())
				holders.Add(group);
			HashSet<Guid> ids = new HashSet<Guid>(holders.Select(h => h.ID));

			List<KeyValuePair<Permission, string>> granted = new List<KeyValuePair<Permission, string>>();
			foreach (Role role in grants.Roles)
			{
				foreach (AuthorizationObject member in role.Members.Where(m => ids.Contains(m.ID)))
					granted.AddRange(role.Permissions.Select(p => new KeyValuePair<Permission, string>(p, Through("role " + role.Name, member, authorizationObject))));
			}
			foreach (var direct in grants.Direct.Where(d => ids.Contains(d.Key.ID)))
				granted.Add(new KeyValuePair<Permission, string>(direct.Value, Through("directly", direct.Key, authorizationObject)));
			if (granted.Count == 0)
				return string.Empty;

			StringBuilder body = new StringBuilder("<table><tr><th>Permission</th><th>Granted</th></tr>");
			foreach (var permission in granted.GroupBy(g => g.Key.ID))
			{
				body.Append("<tr><td>").Append(Encode(permission.First().Key.Name)).Append("</td><td>")
					.Append(Join(permission.Select(g => g.Value).Distinct())).Append("</td></tr>");
			}
			return body.Append("</table>").ToString();
		}

		private static string Through(string how, AuthorizationObject holder, AuthorizationObject authorizationObject)
		{
			return holder.ID == authorizationObject.ID ? how : how + " (group " + holder.Name + ")";
		}

		private static string Join(IEnumerable<string> names)
		{
			return string.Join(", ", names.Where(n => n != null).Select(Encode));
		}

		private static string Encode(string text)
		{
			return WebUtility.HtmlEncode(text ?? string.Empty);
		}

		private void Show(object item, string body)
		{
			Html = "<html><body><h1>" + Encode(NameOf(item)) + "</h1><p>"
				+ Encode(item == null ? string.Empty : item.GetType().Name) + "</p>" + body + "</body></html>";
			DeleteTempFile();
			m_TempFile = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") + ".html");
			File.WriteAllText(m_TempFile, Html, Encoding.UTF8);
			m_View.Text = Html;
		}

		private static string NameOf(object o)
		{
			if (o == null) return string.Empty;
			var p = o.GetType().GetProperty("Name", typeof(string));
			return p != null ? (string)p.GetValue(o, null) : o.ToString();
		}

		public void DeleteTempFile()
		{
			if (m_TempFile != null && File.Exists(m_TempFile))
				File.Delete(m_TempFile);
			m_TempFile = null;
		}

		private sealed class Role
		{
			public string Name;
			public readonly List<AuthorizationObject> Members = new List<AuthorizationObject>();
			public readonly List<Permission> Permissions = new List<Permission>();
		}

		/// <summary>Who is granted what on an item, read from the repository.</summary>
		private sealed class Grants
		{
			public readonly List<Role> Roles = new List<Role>();
			public readonly List<KeyValuePair<AuthorizationObject, Permission>> Direct = new List<KeyValuePair<AuthorizationObject, Permission>>();

			/// <summary>The grants of a project; null for an item that has none of its own here.</summary>
			public static Grants Read(object item)
			{
				Project project = item as Project;
				if (project == null)
					return null;
				Grants grants = new Grants();
				foreach (ProjectRole projectRole in project.ProjectRoles)
				{
					Role role = new Role { Name = projectRole.Name };
					foreach (ProjectRoleAuthorizationObject member in projectRole.ProjectRoleAuthorizationObjects)
					{
						if (member.AuthorizationObject != null)
							role.Members.Add(member.AuthorizationObject);
					}
					foreach (ProjectRolePermission permission in projectRole.ProjectRolePermissions)
					{
						if (permission.Permission != null)
							role.Permissions.Add(permission.Permission);
					}
					grants.Roles.Add(role);
				}
				foreach (ProjectUserPermission permission in project.ProjectUserPermissions)
				{
					if (permission.AuthorizationObject != null && permission.Permission != null)
						grants.Direct.Add(new KeyValuePair<AuthorizationObject, Permission>(permission.AuthorizationObject, permission.Permission));
				}
				grants.Roles.Sort((a, b) => string.Compare(a.Name, b.Name, StringComparison.CurrentCultureIgnoreCase));
				return grants;
			}
		}
	}
}
