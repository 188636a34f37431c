/*
 * Asks for the children of one element browser member, named by a node path given at construction.
 * The path is written into a member element after the base parameters. The reply is loaded as a
 * single Member, and only its Children list is handed back.
 */
using System;
using Torvodex.onVision.WSDataProvider;
using System.Collections.Generic;
using System.Text;
using Torvodex.onVision.WSDataProvider.PropertyBags.ElementBrowser;
using Torvodex.onVision.WSDataProvider.PropertyBags;

namespace Torvodex.onVision.WebServices.Commands
{
	/// <summary>
	/// Retrieves element browser's member childrens specified by 
	/// node path.
	/// </summary>
	public class SelectMemberGetChildren : InstanceDependantCommand
	{
		#region Constructors

		public SelectMemberGetChildren(string member)
		{

			m_sCommandId = "SelectMember_GetChildren";
			m_sMember = member;

		}

		#endregion

		#region ICommand Members

		/// <summary>
		/// Creates xml document out of the parameter structure.
		/// </summary>
		protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
		{
			base.OnWriteParametersNodeChildren(ref buffer);

			buffer.Append("<member>");
			buffer.Append(this.m_sMember);
			buffer.Append("</member>");
		}


		#endregion

		#region Methods



        public CommandStatus Execute(out System.Collections.Generic.List<WSDataProvider.PropertyBags.ElementBrowser.Member> members)
        {
            members = null;
            try
            {
                string temp = string.Empty;
                base.Execute(out temp);
                // The reply describes the parent member; when loading fails, members stays null
                // and the error goes into Result instead of being thrown.
                Member member = Torvodex.onVision.WSDataProvider.XmlObject.Load<Member>(temp);
                members = member.Children;
            }
            catch (Exception x)
            {
                this.Result.AddError(x);
            }

            // Status is returned in both cases, so callers check it before using members.
            return this.Status;
        }

		#endregion

		#region Member Data

		private string m_sMember = "";

		#endregion

	}
}
