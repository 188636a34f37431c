using System;
using Torvodex.onVision.WSDataProvider;
using System.Collections.Generic;
using System.Text;

namespace Torvodex.onVision.WebServices.Commands
{
    /// <summary>
    /// Searches element browser's members for a search string.
    /// </summary>
    public class SelectMemberFind : InstanceDependantCommand
    {
        #region Constructors

        /// <summary>
        /// Representation of the soap command select_member_find
        /// </summary>
        /// <param name="searchString">The search string</param>
        /// <param name="forwarddirection"> true=from current position to end of tree 
        /// false=from beginning of tree to curent position</param>
        public SelectMemberFind(string searchString, bool forwarddirection)
        {

            m_sCommandId = "SelectMember_Find";

            m_sSearchString = searchString;
            m_bForwardDirection = forwarddirection;
        }

        #endregion

        #region ICommand Members

        /// <summary>
        /// Creates xml document out of the parameter structure.
        /// </summary>
        protected override void OnWriteParametersNodeChildren(ref StringBuilder buffer)
        {
            base.OnWriteParametersNodeChildren(ref buffer);

            buffer.Append("<searchstring>");
            buffer.Append(System.Security.SecurityElement.Escape(this.m_sSearchString));
            buffer.Append("</searchstring>");

            buffer.Append("<forwarddirection>");
            buffer.Append(this.m_bForwardDirection ? "True" : "False");
            buffer.Append("</forwarddirection>");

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
				
                WSDataProvider.PropertyBags.ElementBrowser.Member member = 
                    Torvodex.onVision.WSDataProvider.XmlObject.Load<WSDataProvider.PropertyBags.ElementBrowser.Member>(temp);
                
				members = member.Children;
            }
            catch (Exception x)
            {
                this.Result.AddError(x);
            }

            return this.Status;
        }

        #endregion

        #region Member Data

        private readonly bool m_bForwardDirection;
        private readonly string m_sSearchString = "";

        #endregion

    }
}
