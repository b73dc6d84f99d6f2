// Stand-in for ConetCommon's EnumDisplayNameBaseAttribute (the maker's library is not available):
// an enum member's display name is looked up by resource key in the resource manager that the
// derived attribute supplies.
using System;
using System.Resources;

namespace ConetCommon.Utilities.Attributes
{
    [AttributeUsage(AttributeTargets.Field, AllowMultiple = false)]
    public abstract class EnumDisplayNameBaseAttribute : Attribute
    {
        private readonly string key;

        protected EnumDisplayNameBaseAttribute(string key)
        {
            this.key = key;
        }

        /// <summary>The localized name of the resource key, or the key itself where none is found.</summary>
        public string DisplayName => GetResourceManager()?.GetString(key) ?? key;

        /// <summary>The resource manager that holds the display names.</summary>
        public abstract ResourceManager GetResourceManager();
    }
}
