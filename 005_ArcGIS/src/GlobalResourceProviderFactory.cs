using System;
using System.Globalization;
using System.Resources;
using System.Web.Compilation;

/// <summary>
/// Serves the global resources (GetGlobalResourceObject and &lt;%$ Resources %&gt;) from the resources
/// embedded in this assembly as "Resources.&lt;class key&gt;.resources", the ones the strongly typed
/// classes of 004 read. web.config names it in globalization/@resourceProviderFactoryType.
/// </summary>
public class GlobalResourceProviderFactory : ResourceProviderFactory
{
    public override IResourceProvider CreateGlobalResourceProvider(string classKey)
    {
        return new GlobalResourceProvider(classKey);
    }

    /// <summary>
    /// The pages have no local resources. Always throws a <see cref="NotSupportedException"/>.
    /// </summary>
    public override IResourceProvider CreateLocalResourceProvider(string virtualPath)
    {
        throw new NotSupportedException();
    }

    private class GlobalResourceProvider : IResourceProvider
    {
        private readonly string _baseName;
        private readonly ResourceManager _resourceManager;

        public GlobalResourceProvider(string classKey)
        {
            _baseName = classKey.StartsWith("Resources.") ? classKey : "Resources." + classKey;
            _resourceManager = new ResourceManager(_baseName, typeof(GlobalResourceProviderFactory).Assembly);
            // the pages read "OK" also as "Ok", and a .resx can't hold keys that differ only in case
            _resourceManager.IgnoreCase = true;
        }

        public object GetObject(string resourceKey, CultureInfo culture)
        {
            return _resourceManager.GetObject(resourceKey, culture);
        }

        public IResourceReader ResourceReader
        {
            get { return new ResourceReader(typeof(GlobalResourceProviderFactory).Assembly.GetManifestResourceStream(_baseName + ".resources")); }
        }
    }
}
