// Stand-in for AutoCAD's API, written for this project: database objects, entities, extended
// data, graphics and colours (no AutoCAD code is used).
using System;
using System.Collections.Generic;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
using Exception = Autodesk.AutoCAD.Runtime.Exception;

namespace Autodesk.AutoCAD.Colors
{
    public enum ColorMethod { ByAci = 195 }

    public sealed class Color
    {
        internal short Index;
        public static Color FromColorIndex(ColorMethod colorMethod, short colorIndex) => new Color { Index = colorIndex };
    }
}

namespace Autodesk.AutoCAD.GraphicsInterface
{
    public abstract class Drawable : Runtime.RXObject
    {
        public virtual DatabaseServices.ObjectId Id => default(DatabaseServices.ObjectId);
    }

    /// <summary>What a jig draws; the stand-in keeps the count of calls only.</summary>
    public class WorldGeometry
    {
        internal int Calls;
        public bool WorldLine(Point3d startPoint, Point3d endPoint) { Calls++; return true; }
        public bool Draw(Drawable value) { Calls++; return true; }
    }

    public class WorldDraw
    {
        public WorldGeometry Geometry { get; } = new WorldGeometry();
    }
}

namespace Autodesk.AutoCAD.DatabaseServices
{
    public abstract class DBObject : GraphicsInterface.Drawable
    {
        internal ObjectId id;
        internal long HandleValue;
        internal Database Database;
        internal ObjectId OwnerId;
        internal bool IsErased;
        List<TypedValue> xdata = new List<TypedValue>();

        public override ObjectId Id => id;
        public ObjectId ObjectId => id;
        public Handle Handle => new Handle(HandleValue);
        public void UpgradeOpen() { }

        public void Erase()
        {
            if (IsErased) throw new Exception("eWasErased");
            IsErased = true;
            Database?.TransactionManager.Top?.Undo.Add(() => IsErased = false);
        }

        /// <summary>Setting replaces the data of each application named in the value (an application
        /// given with no values loses its data); the application must be registered.</summary>
        public ResultBuffer XData
        {
            get => xdata.Count == 0 ? null : new ResultBuffer(xdata.ToArray());
            set
            {
                var regApps = (SymbolTable)(Database ?? ApplicationServices.Application.DocumentManager.MdiActiveDocument?.Database)?.RegAppTableId.Obj;
                foreach (var g in Groups(value.Items))
                {
                    var app = (string)g[0].Value;
                    if (regApps != null && !regApps.Has(app)) throw new Exception("eRegappIdNotFound");
                    var list = Groups(xdata).Where(o => !string.Equals((string)o[0].Value, app, StringComparison.OrdinalIgnoreCase)).SelectMany(o => o).ToList();
                    if (g.Count > 1) list.AddRange(g);
                    xdata = list;
                }
            }
        }

        static List<List<TypedValue>> Groups(List<TypedValue> items)
        {
            var r = new List<List<TypedValue>>();
            foreach (var tv in items)
                if (tv.TypeCode == (short)DxfCode.ExtendedDataRegAppName) r.Add(new List<TypedValue> { tv });
                else if (r.Count > 0) r[r.Count - 1].Add(tv);
                else throw new Exception("eBadDxfSequence");
            return r;
        }

        public ResultBuffer GetXDataForApplication(string applicationName)
        {
            var g = Groups(xdata).FirstOrDefault(o => string.Equals((string)o[0].Value, applicationName, StringComparison.OrdinalIgnoreCase));
            return g == null ? null : new ResultBuffer(g.ToArray());
        }

        internal string XDataText => string.Join(";", Groups(xdata).Select(g => string.Join("|", g.Select(t => t.Value))));

        /// <summary>A copy that is in no drawing yet, with its own copy of the extended data.</summary>
        public override object Clone()
        {
            var c = (DBObject)MemberwiseClone();
            c.id = default(ObjectId); c.Database = null; c.OwnerId = default(ObjectId);
            c.IsErased = false;
            c.xdata = new List<TypedValue>(xdata);
            return c;
        }
    }

    public abstract class Entity : DBObject
    {
        /// <summary>Null until given; AppendEntity into a drawing then gives the current layer.</summary>
        internal string layer;
        public string Layer { get => layer ?? "0"; set => layer = value; }
        public int ColorIndex { get; set; } = 256;
        public bool Visible { get; set; } = true;

        public void SetDatabaseDefaults(Database db)
        {
            Layer = db.Clayer.IsNull ? "0" : ((SymbolTableRecord)db.Clayer.Obj).Name;
            ColorIndex = 256;
        }
        public void SetDatabaseDefaults() => SetDatabaseDefaults(ApplicationServices.Application.DocumentManager.MdiActiveDocument.Database);
        public virtual void TransformBy(Matrix3d transform) { }
        public void Unhighlight() { }

        internal abstract IEnumerable<Point3d> Corners();
        internal abstract string Geometry { get; }
        /// <summary>Distance from p to the entity, seen from above (Z ignored).</summary>
        internal abstract double Distance(Point3d p);
        internal static double SegmentDistance(Point3d p, Point3d a, Point3d b)
        {
            double dx = b.X - a.X, dy = b.Y - a.Y, l = dx * dx + dy * dy;
            double t = l == 0 ? 0 : Math.Max(0, Math.Min(1, ((p.X - a.X) * dx + (p.Y - a.Y) * dy) / l));
            return Math.Sqrt(Math.Pow(p.X - a.X - t * dx, 2) + Math.Pow(p.Y - a.Y - t * dy, 2));
        }
        internal static double Flat(Point3d a, Point3d b) => Math.Sqrt((a.X - b.X) * (a.X - b.X) + (a.Y - b.Y) * (a.Y - b.Y));
        internal static string Fmt(double d) => d.ToString("0.####", System.Globalization.CultureInfo.InvariantCulture);
    }

    public abstract class Curve : Entity
    {
        public abstract Point3d StartPoint { get; }
        public abstract Point3d EndPoint { get; }
    }

    public class Line : Curve
    {
        Point3d s, e;
        public Line() { }
        public Line(Point3d pointer1, Point3d pointer2) { s = pointer1; e = pointer2; }
        public override Point3d StartPoint => s;
        public override Point3d EndPoint => e;
        public override void TransformBy(Matrix3d m) { s = m.Apply(s); e = m.Apply(e); }
        internal override IEnumerable<Point3d> Corners() => new[] { s, e };
        internal override string Geometry => $"start={s} end={e}";
        internal override double Distance(Point3d p) => SegmentDistance(p, s, e);
    }

    public class Arc : Curve
    {
        Point3d c; double r, a0, a1;
        public Arc(Point3d center, double radius, double startAngle, double endAngle) { c = center; r = radius; a0 = startAngle; a1 = endAngle; }
        Point3d At(double a) => new Point3d(c.X + r * Math.Cos(a), c.Y + r * Math.Sin(a), c.Z);
        public override Point3d StartPoint => At(a0);
        public override Point3d EndPoint => At(a1);
        double Sweep(double a) { var d = (a - a0) % (2 * Math.PI); return d < 0 ? d + 2 * Math.PI : d; }
        bool Covers(double a) => Sweep(a) <= Sweep(a1) + 1e-12;
        public override void TransformBy(Matrix3d m)
        {
            Point3d s = m.Apply(StartPoint), e = m.Apply(EndPoint), nc = m.Apply(c);
            if (m.Mirrors) { var t = s; s = e; e = t; }
            c = nc; r *= m.Scale;
            a0 = Math.Atan2(s.Y - c.Y, s.X - c.X); a1 = Math.Atan2(e.Y - c.Y, e.X - c.X);
        }
        internal override IEnumerable<Point3d> Corners()
            => new[] { 0, 0.5, 1, 1.5 }.Select(k => k * Math.PI).Where(Covers).Select(At).Concat(new[] { StartPoint, EndPoint });
        internal override string Geometry => $"center={c} radius={Fmt(r)} angles={Fmt(a0)},{Fmt(a1)}";
        internal override double Distance(Point3d p)
            => Covers(Math.Atan2(p.Y - c.Y, p.X - c.X)) ? Math.Abs(Flat(p, c) - r) : Math.Min(Flat(p, StartPoint), Flat(p, EndPoint));
    }

    public class Circle : Curve
    {
        public Circle() { }
        public Point3d Center { get; set; }
        public double Radius { get; set; }
        public override Point3d StartPoint => Center + new Vector3d(Radius, 0, 0);
        public override Point3d EndPoint => StartPoint;
        public override void TransformBy(Matrix3d m) { Center = m.Apply(Center); Radius *= m.Scale; }
        internal override IEnumerable<Point3d> Corners() => new[] { Center + new Vector3d(-Radius, -Radius, 0), Center + new Vector3d(Radius, Radius, 0) };
        internal override string Geometry => $"center={Center} radius={Fmt(Radius)}";
        internal override double Distance(Point3d p) => Math.Abs(Flat(p, Center) - Radius);
    }

    public enum TextHorizontalMode { TextLeft = 0, TextCenter = 1 }
    public enum TextVerticalMode { TextBottom = 1, TextVerticalMid = 2, TextTop = 3 }

    public class DBText : Entity
    {
        public DBText() { }
        public string TextString { get; set; } = "";
        public double Height { get; set; } = 2.5;
        public double Rotation { get; set; }
        public double WidthFactor { get; set; } = 1;
        public TextHorizontalMode HorizontalMode { get; set; }
        public TextVerticalMode VerticalMode { get; set; }
        Point3d position;
        /// <summary>Text aligned other than left and base line stands at its alignment point.</summary>
        public Point3d Position { get => HorizontalMode == TextHorizontalMode.TextLeft && VerticalMode == 0 ? position : AlignmentPoint; set => position = value; }
        public Point3d AlignmentPoint { get; set; }
        public override void TransformBy(Matrix3d m)
        {
            position = m.Apply(position); AlignmentPoint = m.Apply(AlignmentPoint);
            Rotation += m.XAngle; Height *= m.Scale;
        }
        internal override IEnumerable<Point3d> Corners() => new[] { Position, AlignmentPoint };
        internal override string Geometry => $"position={Position} align={AlignmentPoint} height={Fmt(Height)} rotation={Fmt(Rotation)} text=\"{TextString}\"";
        internal override double Distance(Point3d p) => Math.Min(Flat(p, Position), Flat(p, AlignmentPoint));
    }

    public class BlockReference : Entity
    {
        public BlockReference(Point3d position, ObjectId blockTableRecord) { Position = position; BlockTableRecord = blockTableRecord; }
        public Point3d Position { get; set; }
        public double Rotation { get; set; }
        public Scale3d ScaleFactors { get; set; } = new Scale3d(1, 1, 1);
        public ObjectId BlockTableRecord { get; }
        internal string Name => ((SymbolTableRecord)BlockTableRecord.Obj)?.Name;

        /// <summary>Block coordinates to drawing coordinates: scale about the block origin, rotate, move to Position.</summary>
        Matrix3d Transform
        {
            get
            {
                var btr = (BlockTableRecord)BlockTableRecord.Obj;
                var s = ScaleFactors;
                var scale = Matrix3d.AlignCoordinateSystem(Point3d.Origin, new Vector3d(1, 0, 0), new Vector3d(0, 1, 0), Vector3d.ZAxis,
                    Point3d.Origin, new Vector3d(s.X, 0, 0), new Vector3d(0, s.Y, 0), new Vector3d(0, 0, s.Z));
                return Matrix3d.Displacement(Position - Point3d.Origin) * Matrix3d.Rotation(Rotation, Vector3d.ZAxis, Point3d.Origin)
                    * scale * Matrix3d.Displacement(Point3d.Origin - (btr?.Origin ?? Point3d.Origin));
            }
        }

        public override void TransformBy(Matrix3d m)
        {
            Position = m.Apply(Position); Rotation += m.XAngle;
            var k = m.Scale; var s = ScaleFactors;
            ScaleFactors = new Scale3d(s.X * (m.Mirrors ? -k : k), s.Y * k, s.Z * k);
        }

        internal override IEnumerable<Point3d> Corners()
        {
            var btr = (BlockTableRecord)BlockTableRecord.Obj;
            var pts = btr == null ? new List<Point3d>() : btr.SelectMany(i => ((Entity)i.Obj).Corners()).ToList();
            if (pts.Count == 0) return new[] { Position };
            var e = new Extents3d(pts[0], pts[0]);
            foreach (var p in pts) e.Add(p);
            e.TransformBy(Transform);
            return new[] { e.MinPoint, e.MaxPoint };
        }
        internal override string Geometry => $"position={Position} rotation={Fmt(Rotation)} scale={ScaleFactors} block={Name}";
        internal override double Distance(Point3d p)
        {
            var c = Corners().ToList();
            double dx = Math.Max(0, Math.Max(c[0].X - p.X, p.X - c[1 % c.Count].X)), dy = Math.Max(0, Math.Max(c[0].Y - p.Y, p.Y - c[1 % c.Count].Y));
            return Math.Sqrt(dx * dx + dy * dy);
        }
    }

    public enum BooleanOperationType { BoolUnite = 0 }
    public enum SweepOptionsAlignOption { AlignSweepEntityToPath = 1 }

    public sealed class SweepOptions { }

    public sealed class SweepOptionsBuilder
    {
        public SweepOptionsAlignOption Align { get; set; }
        public bool Bank { get; set; }
        public Point3d BasePoint { get; set; }
        public SweepOptions ToSweepOptions() => new SweepOptions();
    }

    public struct Solid3dMassProperties
    {
        internal Solid3dMassProperties(Point3d c) { Centroid = c; }
        public Point3d Centroid { get; }
    }

    /// <summary>Kept as simple geometry: a list of cylinders (axis start, axis end, radius).</summary>
    public class Solid3d : Entity
    {
        List<(Point3d a, Point3d b, double r)> parts = new List<(Point3d, Point3d, double)>();
        public Solid3d() { }

        /// <summary>A circle swept along a line or curve, taken from its start to its end point.</summary>
        public void CreateSweptSolid(Entity sweepEntity, Entity pathEntity, SweepOptions sweepOptions)
        {
            if (!(sweepEntity is Circle c) || !(pathEntity is Curve path)) throw new Exception("eInvalidInput");
            parts = new List<(Point3d, Point3d, double)> { (path.StartPoint, path.EndPoint, c.Radius) };
        }

        public Solid3dMassProperties MassProperties
        {
            get
            {
                double v = 0, x = 0, y = 0, z = 0;
                foreach (var (a, b, r) in parts)
                {
                    var w = r * r * Math.Max((b - a).Length, 1e-12);
                    v += w; x += w * (a.X + b.X) / 2; y += w * (a.Y + b.Y) / 2; z += w * (a.Z + b.Z) / 2;
                }
                return new Solid3dMassProperties(v == 0 ? Point3d.Origin : new Point3d(x / v, y / v, z / v));
            }
        }

        /// <summary>Union keeps both bodies as one compound; the other solid is left empty.</summary>
        public void BooleanOperation(BooleanOperationType operation, Solid3d solid)
        {
            parts.AddRange(solid.parts);
            solid.parts = new List<(Point3d, Point3d, double)>();
        }

        public override void TransformBy(Matrix3d m) => parts = parts.Select(p => (m.Apply(p.a), m.Apply(p.b), p.r * m.Scale)).ToList();
        public override object Clone() { var c = (Solid3d)base.Clone(); c.parts = parts.ToList(); return c; }
        internal override IEnumerable<Point3d> Corners()
            => parts.SelectMany(p => new[] { p.a, p.b }.SelectMany(q => new[] { q + new Vector3d(-p.r, -p.r, -p.r), q + new Vector3d(p.r, p.r, p.r) }));
        internal override string Geometry => $"centroid={MassProperties.Centroid} cylinders=" + string.Join(";", parts.Select(p => $"{p.a}-{p.b}r{Fmt(p.r)}"));
        internal override double Distance(Point3d p) => parts.Count == 0 ? double.MaxValue : parts.Min(c => Math.Max(0, SegmentDistance(p, c.a, c.b) - c.r));
    }
}
