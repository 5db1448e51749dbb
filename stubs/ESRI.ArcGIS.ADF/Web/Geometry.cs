// Stand-in for the ESRI ADF web geometry library (not served by any registry): members called by the project only.
using System;
using System.ComponentModel;
using System.Globalization;

namespace ESRI.ArcGIS.ADF.Web.Geometry
{
    /// <summary>
    /// A point in map units.
    /// </summary>
    [Serializable]
    public class Point
    {
        private double _x;
        private double _y;

        public Point(double x, double y)
        {
            _x = x;
            _y = y;
        }

        public double X
        {
            get { return _x; }
            set { _x = value; }
        }

        public double Y
        {
            get { return _y; }
            set { _y = value; }
        }
    }

    /// <summary>
    /// A rectangle in map units.
    /// </summary>
    [Serializable]
    [TypeConverter(typeof(EnvelopeConverter))]
    public class Envelope : ICloneable
    {
        private double _xMin;
        private double _yMin;
        private double _xMax;
        private double _yMax;

        public Envelope(double xMin, double yMin, double xMax, double yMax)
        {
            _xMin = xMin;
            _yMin = yMin;
            _xMax = xMax;
            _yMax = yMax;
        }

        public double XMin
        {
            get { return _xMin; }
            set { _xMin = value; }
        }

        public double YMin
        {
            get { return _yMin; }
            set { _yMin = value; }
        }

        public double XMax
        {
            get { return _xMax; }
            set { _xMax = value; }
        }

        public double YMax
        {
            get { return _yMax; }
            set { _yMax = value; }
        }

        public double Width
        {
            get { return _xMax - _xMin; }
        }

        public double Height
        {
            get { return _yMax - _yMin; }
        }

        public object Clone()
        {
            return new Envelope(_xMin, _yMin, _xMax, _yMax);
        }
    }

    /// <summary>
    /// Converts an envelope to and from the text "xmin,ymin,xmax,ymax" (the Extent attribute of a map tag).
    /// </summary>
    public class EnvelopeConverter : TypeConverter
    {
        public override bool CanConvertFrom(ITypeDescriptorContext context, Type sourceType)
        {
            return sourceType == typeof(string) || base.CanConvertFrom(context, sourceType);
        }

        public override object ConvertFrom(ITypeDescriptorContext context, CultureInfo culture, object value)
        {
            string text = value as string;
            if (text == null)
                return base.ConvertFrom(context, culture, value);
            string[] parts = text.Split(',');
            if (parts.Length != 4)
                throw new FormatException(string.Format("'{0}' is not an extent (xmin,ymin,xmax,ymax).", text));
            CultureInfo numbers = culture ?? CultureInfo.InvariantCulture;
            return new Envelope(double.Parse(parts[0], numbers), double.Parse(parts[1], numbers),
                double.Parse(parts[2], numbers), double.Parse(parts[3], numbers));
        }

        public override object ConvertTo(ITypeDescriptorContext context, CultureInfo culture, object value, Type destinationType)
        {
            Envelope envelope = value as Envelope;
            if (envelope == null || destinationType != typeof(string))
                return base.ConvertTo(context, culture, value, destinationType);
            CultureInfo numbers = culture ?? CultureInfo.InvariantCulture;
            return string.Join(",", new string[] { envelope.XMin.ToString("R", numbers), envelope.YMin.ToString("R", numbers),
                envelope.XMax.ToString("R", numbers), envelope.YMax.ToString("R", numbers) });
        }
    }
}
