// Stand-in for the ESRI ADF web core library's exceptions (not served by any registry): members called by the project only.
using System;

namespace ESRI.ArcGIS.ADF.Web
{
    /// <summary>
    /// A resource's spatial reference cannot be used with the map's.
    /// </summary>
    public class SpatialReferenceNotSupportedException : Exception
    {
        public SpatialReferenceNotSupportedException(string message)
            : base(message)
        {
        }
    }

    /// <summary>
    /// A resource's spatial reference is unknown to the map.
    /// </summary>
    public class UnsupportedSpatialReferenceException : Exception
    {
        public UnsupportedSpatialReferenceException(string message)
            : base(message)
        {
        }
    }

    /// <summary>
    /// A rotated resource cannot be the map's primary resource.
    /// </summary>
    public class RotationNotSupportedException : Exception
    {
        private string _resourceName;

        public RotationNotSupportedException(string message, string resourceName)
            : base(message)
        {
            _resourceName = resourceName;
        }

        public string ResourceName
        {
            get { return _resourceName; }
        }
    }

    /// <summary>
    /// A task needs a service of a type that the application does not have yet.
    /// </summary>
    public class SupportingServiceRequiredException : Exception
    {
        public SupportingServiceRequiredException(string message)
            : base(message)
        {
        }
    }
}
