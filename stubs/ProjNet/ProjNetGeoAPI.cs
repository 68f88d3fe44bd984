// Stand-in for the GeoAPI-era ProjNet API (ICoordinateSystem, IProjectedCoordinateSystem,
// ProjNet.Converters.WellKnownText.CoordinateSystemWktReader, IMathTransform.TransformList) that
// 001_WindowsControlLibrary's ClassProjManager calls. ProjNET 2.0.0, the version served, has
// another API; every call here is handed on to it.
extern alias ProjNetReal;
using System.Collections.Generic;
using Real = ProjNetReal::ProjNet.CoordinateSystems;
using RealTrans = ProjNetReal::ProjNet.CoordinateSystems.Transformations;
using RealWkt = ProjNetReal::ProjNet.IO.CoordinateSystems;

namespace ProjNet.CoordinateSystems
{
    /// <summary>A coordinate system; wraps a ProjNET 2 coordinate system.</summary>
    public interface ICoordinateSystem
    {
        string WKT { get; }
    }

    /// <summary>A projected coordinate system and the geographic system it rests on.</summary>
    public interface IProjectedCoordinateSystem : ICoordinateSystem
    {
        GeographicCoordinateSystem GeographicCoordinateSystem { get; }
    }

    public abstract class CoordinateSystem : ICoordinateSystem
    {
        internal abstract Real.CoordinateSystem Inner { get; }
        public string WKT { get { return Inner.WKT; } }

        internal static CoordinateSystem Wrap(object o)
        {
            var p = o as Real.ProjectedCoordinateSystem;
            if (p != null) return new ProjectedCoordinateSystem(p);
            var g = o as Real.GeographicCoordinateSystem;
            if (g != null) return new GeographicCoordinateSystem(g);
            // Any other kind of system the WKT describes, such as a geocentric one, gives null
            // here, where the GeoAPI-era reader returns that system.
            return null;
        }
    }

    public class GeographicCoordinateSystem : CoordinateSystem
    {
        private readonly Real.GeographicCoordinateSystem inner;
        internal GeographicCoordinateSystem(Real.GeographicCoordinateSystem inner) { this.inner = inner; }
        internal override Real.CoordinateSystem Inner { get { return inner; } }
    }

    public class ProjectedCoordinateSystem : CoordinateSystem, IProjectedCoordinateSystem
    {
        private readonly Real.ProjectedCoordinateSystem inner;
        internal ProjectedCoordinateSystem(Real.ProjectedCoordinateSystem inner) { this.inner = inner; }
        internal override Real.CoordinateSystem Inner { get { return inner; } }
        public GeographicCoordinateSystem GeographicCoordinateSystem
        {
            get { return new GeographicCoordinateSystem(inner.GeographicCoordinateSystem); }
        }
    }
}

namespace ProjNet.Converters.WellKnownText
{
    using ProjNet.CoordinateSystems;

    public static class CoordinateSystemWktReader
    {
        /// <summary>Reads a WKT coordinate system (a trailing ';' is allowed).</summary>
        public static object Parse(string wkt)
        {
            string text = wkt.Trim().TrimEnd(';');
            return CoordinateSystem.Wrap(RealWkt.CoordinateSystemWktReader.Parse(text));
        }
    }
}

namespace ProjNet.CoordinateSystems.Transformations
{
    using ProjNet.CoordinateSystems;

    public interface IMathTransform
    {
        List<double[]> TransformList(List<double[]> points);
    }

    public interface ICoordinateTransformation
    {
        IMathTransform MathTransform { get; }
    }

    internal class MathTransformWrapper : IMathTransform
    {
        private readonly RealTrans.MathTransform inner;
        internal MathTransformWrapper(RealTrans.MathTransform inner) { this.inner = inner; }

        public List<double[]> TransformList(List<double[]> points)
        {
            var result = new List<double[]>(points.Count);
            foreach (var p in points)
            {
                // Only x and y are read and returned, so a third ordinate such as a height is
                // dropped, where the GeoAPI-era TransformList keeps it.
                double x = p[0], y = p[1];
                inner.Transform(ref x, ref y);
                result.Add(new[] { x, y });
            }
            return result;
        }
    }

    internal class CoordinateTransformationWrapper : ICoordinateTransformation
    {
        internal CoordinateTransformationWrapper(RealTrans.ICoordinateTransformation inner)
        {
            MathTransform = new MathTransformWrapper(inner.MathTransform);
        }
        public IMathTransform MathTransform { get; private set; }
    }

    public class CoordinateTransformationFactory
    {
        public ICoordinateTransformation CreateFromCoordinateSystems(ICoordinateSystem sourceCS, ICoordinateSystem targetCS)
        {
            var real = new RealTrans.CoordinateTransformationFactory();
            return new CoordinateTransformationWrapper(real.CreateFromCoordinateSystems(((CoordinateSystem)sourceCS).Inner, ((CoordinateSystem)targetCS).Inner));
        }
    }
}
