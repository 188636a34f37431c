using System;
using NUnit.Framework.Interfaces;
using NUnit.Framework.Internal;

namespace Agora.Setup.Tests
{
    /// <summary>
    /// A test of the fixtures in src/ that needs what this machine can't have: named, with the
    /// reason, in the project file (an AssemblyAttribute item), it is skipped with that reason.
    /// </summary>
    [AttributeUsage(AttributeTargets.Assembly, AllowMultiple = true)]
    public sealed class ExcludedAttribute : Attribute, IApplyToTest
    {
        private readonly string Name, Reason;

        public ExcludedAttribute(string Name, string Reason)
        {
            this.Name = Name;
            this.Reason = Reason;
        }

        public void ApplyToTest(Test Test)
        {
            if (Test.FullName == Name)
            {
                Test.RunState = RunState.Ignored;
                Test.Properties.Set(PropertyNames.SkipReason, Reason);
            }
            foreach (Test Child in Test.Tests) ApplyToTest(Child);
        }
    }
}
