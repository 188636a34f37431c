/*
 * Checks the string extension that sorts a member-property name into SYSTEM, USER or Unknown: KEY
 * and NAME are system, MEMBER_CAPTION is user, and any other name, such as Colour, is Unknown.
 */
using NUnit.Framework;
using Torvodex.Reporting.DatabaseObjectModel.Olap;

namespace Torvodex.Reporting.OlapObjectModel.Tests
{
    [TestFixture]
    public class MemberPropertiesTests
    {
        [Test]
        public void ServerPropertiesAreSystemOthersUserOrUnknown()
        {
            Assert.AreEqual(MemberPropertyType.SYSTEM, "KEY".GetMemberPropertyType());
            Assert.AreEqual(MemberPropertyType.SYSTEM, "NAME".GetMemberPropertyType());
            Assert.AreEqual(MemberPropertyType.USER, "MEMBER_CAPTION".GetMemberPropertyType());
            // Names are matched as the server spells them (upper case); anything else is unknown.
            Assert.AreEqual(MemberPropertyType.Unknown, "key".GetMemberPropertyType());
            Assert.AreEqual(MemberPropertyType.Unknown, "Colour".GetMemberPropertyType());
        }
    }
}
