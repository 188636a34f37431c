/*
 * Default MDX builder: it owns one MembersBuilder and one AxisBuilder for its whole lifetime and
 * builds the statement parts (sets, SELECT, WITH, FROM, calculated members) on request, each as a
 * new object except the empty set, which comes from Set.Set.Empty. The property getters and the
 * set, SELECT and WITH factories are virtual and both builders are protected fields, so a derived
 * builder can replace one part while keeping the rest.
 */
using System.Collections.Generic;
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Builder.Axes;
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Builder.CalculatedMembers;
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Builder.MemberDecorators;
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Builder.Set;
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Builder.Tuple;
using Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Interfaces;
using Member = Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Builder.Lists.Member;

namespace Torvodex.Reporting.DatabaseInterfaces.MdxGenerator.Builder.Builders
{
    internal class MdxBuilder : IMdxBuilder
    {
        #region Constructors
        public MdxBuilder()
        {
            // The common decorator factory is fixed here; changing decoration means assigning
            // _membersBuilder in a derived constructor or overriding MembersBuilder.
            _membersBuilder = new MembersBuilder(new MemberDecoratorFactoryCommon());
            _axisBuilder = new AxisBuilder();
        }
        #endregion

        #region IMdxBuilder Members
        public virtual IMembersBuilder MembersBuilder
        {
            get
            {
                return _membersBuilder;
            }
        }

        public virtual IAxisBuilder AxisBuilder
        {
            get
            {
                return _axisBuilder;
            }
        }
        public virtual ISet CreateSet()
        {
            return Set.Set.Empty;
        }
        public virtual ISet CreateSet(IMembers members)
        {
            return new Set.Set(members);
        }
        public virtual ISelect CreateSelect(IAxes axes)
        {
            return new Select(axes);
        }
        public virtual IWith CreateWith()
        {
            return new With();
        }
        public IFrom CreateFrom(string cube)
        {
            return new From(cube);
        }
        public IFrom CreateFrom(IList<string> cubes)
        {
            return new From(cubes);
        }
        public ICalculatedMember CreateCalculatedMember(string memebrName, string memberValue)
        {
            // Uses the field rather than the virtual MembersBuilder property, so overriding that
            // property does not change how the calculated member's name is built; the value string
            // is passed on unchanged.
            IMember m = _membersBuilder.CreateMember(memebrName);
            return new CalculatedMember(m, memberValue);
        }
        #endregion

        #region Protected Fields
        protected MembersBuilder       _membersBuilder;
        protected AxisBuilder          _axisBuilder;
        #endregion
    }
}
