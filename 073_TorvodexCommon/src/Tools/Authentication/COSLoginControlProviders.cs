using System;
using System.Collections.Generic;

namespace Torvodex.Common.Tools.Authentication
{
    /// <summary>One sign-in provider a login control offers.</summary>
    public class COSLoginControlProvider
    {
        public COSLoginControlProvider(Guid providerType, string name, bool needsPassword)
        {
            ProviderType = providerType;
            Name = name;
            NeedsPassword = needsPassword;
        }

        public Guid ProviderType { get; private set; }
        public string Name { get; private set; }
        public bool NeedsPassword { get; private set; }

        /// <summary>A provider that asks for a password asks for the user's name too.</summary>
        public bool EnableUserName
        {
            get { return NeedsPassword; }
        }

        public override string ToString()
        {
            return Name;
        }
    }

    /// <summary>The sign-in providers of one repository.</summary>
    public class COSLoginControlProviders : List<COSLoginControlProvider>
    {
    }
}
