// Stand-in for AutoCAD's API, written for this project: the editor, its prompts, selection
// filters and jigs; prompts take their answers from the host's input (no AutoCAD code is used).
using System;
using System.Collections.Generic;
using System.Globalization;
using System.Linq;
using AcadStandIn;
using Autodesk.AutoCAD.ApplicationServices;
using Autodesk.AutoCAD.DatabaseServices;
using Autodesk.AutoCAD.Geometry;

namespace Autodesk.AutoCAD.EditorInput
{
    public enum PromptStatus { None = 5000, OK = 5100, Cancel = -5002, Error = -5001 }
    public enum SamplerStatus { OK = 0, NoChange = 1, Cancel = 2 }

    [Flags]
    public enum UserInputControls { NullResponseAccepted = 2, NoNegativeResponseAccepted = 64, Accept3dCoordinates = 128 }

    public abstract class PromptOptions
    {
        protected PromptOptions(string message) { Message = message; }
        public string Message { get; set; }
    }

    public abstract class PromptCornerOptionsBase : PromptOptions
    {
        protected PromptCornerOptionsBase(string message) : base(message) { }
        public Point3d BasePoint { get; set; }
        public bool UseBasePoint { get; set; }
    }

    public sealed class PromptPointOptions : PromptCornerOptionsBase
    {
        public PromptPointOptions(string message) : base(message) { }
    }

    public sealed class PromptEntityOptions : PromptOptions
    {
        internal string Reject = "";
        internal readonly List<(Type type, bool exact)> Allowed = new List<(Type, bool)>();
        public PromptEntityOptions(string message) : base(message) { }
        public void SetRejectMessage(string message) { Reject = message; }
        public void AddAllowedClass(Type type, bool exactMatch) { Allowed.Add((type, exactMatch)); }
    }

    public sealed class PromptStringOptions : PromptOptions
    {
        public PromptStringOptions(string message) : base(message) { }
        public bool AllowSpaces { get; set; }
    }

    public sealed class JigPromptPointOptions : PromptOptions
    {
        public JigPromptPointOptions(string message) : base(message) { }
        public UserInputControls UserInputControls { get; set; }
    }

    public class PromptResult
    {
        internal PromptResult(PromptStatus s, string text = "") { Status = s; StringResult = text; }
        public PromptStatus Status { get; }
        public string StringResult { get; }
    }

    public sealed class PromptPointResult : PromptResult
    {
        internal PromptPointResult(PromptStatus s, Point3d p) : base(s) { Value = p; }
        public Point3d Value { get; }
    }

    public sealed class PromptEntityResult : PromptResult
    {
        internal PromptEntityResult(PromptStatus s, ObjectId id) : base(s) { ObjectId = id; }
        public ObjectId ObjectId { get; }
    }

    public sealed class SelectionSet
    {
        readonly ObjectId[] ids;
        internal SelectionSet(ObjectId[] ids) { this.ids = ids; }
        public int Count => ids.Length;
        public ObjectId[] GetObjectIds() => ids.ToArray();
    }

    public sealed class PromptSelectionResult : PromptResult
    {
        internal PromptSelectionResult(PromptStatus s, SelectionSet v) : base(s) { Value = v; }
        public SelectionSet Value { get; }
    }

    /// <summary>Codes: 0 entity type names (comma list, any case), 1001 has extended data of that
    /// application, -4 "&lt;OR"/"OR&gt;" and "&lt;AND"/"AND&gt;" groups; items side by side must all hold.</summary>
    public sealed class SelectionFilter
    {
        readonly TypedValue[] items;
        public SelectionFilter(TypedValue[] value) { items = value ?? new TypedValue[0]; }

        internal bool Matches(Entity e) { int i = 0; return Group(e, ref i, false, null); }

        /// <summary>
        /// Only codes 0 and 1001 and the -4 groups are tested; other codes are skipped as if they
        /// matched, and "&lt;NOT" or "&lt;XOR" groups act as AND, whereas AutoCAD applies them all.
        /// </summary>
        bool Group(Entity e, ref int i, bool any, string end)
        {
            bool result = !any;
            while (i < items.Length)
            {
                var tv = items[i++]; bool m;
                var op = (tv.Value as string ?? "").Trim().ToUpperInvariant();
                if (tv.TypeCode == (short)DxfCode.Operator && op.EndsWith(">")) { if (op == end) break; continue; }
                if (tv.TypeCode == (short)DxfCode.Operator && op.StartsWith("<")) m = Group(e, ref i, op == "<OR", op.Substring(1) + ">");
                else if (tv.TypeCode == (short)DxfCode.Start) m = Names(tv).Contains(DxfName(e));
                else if (tv.TypeCode == (short)DxfCode.ExtendedDataRegAppName) m = Names(tv).Any(a => e.GetXDataForApplication(a) != null);
                else continue;
                result = any ? result || m : result && m;
            }
            return result;
        }

        /// <summary>
        /// Names are compared whole, so wildcard patterns are not expanded, unlike in AutoCAD's
        /// filters.
        /// </summary>
        static IEnumerable<string> Names(TypedValue tv) => Convert.ToString(tv.Value, CultureInfo.InvariantCulture).Split(',').Select(s => s.Trim().ToUpperInvariant()).Where(s => s != "");
        static string DxfName(Entity e) => e is BlockReference ? "INSERT" : e is DBText ? "TEXT" : e is Solid3d ? "3DSOLID" : e.GetType().Name.ToUpperInvariant();
    }

    public abstract class Jig
    {
        protected abstract SamplerStatus Sampler(JigPrompts prompts);
        internal SamplerStatus DoSampler(JigPrompts prompts) => Sampler(prompts);
        internal abstract void Redraw();
    }

    public abstract class DrawJig : Jig
    {
        protected abstract bool WorldDraw(GraphicsInterface.WorldDraw draw);
        internal override void Redraw() => WorldDraw(new GraphicsInterface.WorldDraw());
    }

    public abstract class EntityJig : Jig
    {
        protected EntityJig(Entity entity) { Entity = entity; }
        protected Entity Entity { get; }
        protected abstract bool Update();
        internal override void Redraw() => Update();
    }

    public sealed class JigPrompts
    {
        internal PromptPointResult Last;
        internal JigPrompts() { }
        /// <summary>
        /// The options' UserInputControls are not applied here, while AutoCAD honours them.
        /// </summary>
        public PromptPointResult AcquirePoint(JigPromptPointOptions options) => Last = Editor.Point(options.Message);
    }

    public delegate void PointMonitorEventHandler(object sender, PointMonitorEventArgs e);

    public sealed class InputPointContext
    {
        readonly FullSubentityPath[] picked;
        internal InputPointContext(FullSubentityPath[] p) { picked = p; }
        public FullSubentityPath[] GetPickedEntities() => picked;
    }

    public sealed class PointMonitorEventArgs : EventArgs
    {
        internal PointMonitorEventArgs(InputPointContext c) { Context = c; }
        public InputPointContext Context { get; }
        /// <summary>
        /// Prints a "Tooltip:" line to the output instead of showing a tooltip at the cursor.
        /// </summary>
        public void AppendToolTipText(string value) => Host.Print("Tooltip: " + value + "\n");
    }

    public sealed class Editor
    {
        internal Editor(Document d) { Document = d; }
        public Document Document { get; }
        public event PointMonitorEventHandler PointMonitor;
        ViewTableRecord view = new ViewTableRecord();

        public void WriteMessage(string message) => Host.Print(message);
        /// <summary>
        /// Does nothing here; AutoCAD regenerates the drawing display.
        /// </summary>
        public void Regen() { }

        public ViewTableRecord GetCurrentView() => Copy(view);
        public void SetCurrentView(ViewTableRecord value) { view = Copy(value); }
        static ViewTableRecord Copy(ViewTableRecord v) => new ViewTableRecord
        { CenterPoint = v.CenterPoint, Height = v.Height, Width = v.Width, ViewDirection = v.ViewDirection, Target = v.Target, ViewTwist = v.ViewTwist };

        /// <summary>Model space, the invisible entities too only when asked (as SelectAll scans the whole drawing).</summary>
        IEnumerable<Entity> ModelSpace(bool invisible = false)
            => Document.Database.Space(BlockTableRecord.ModelSpace).Select(i => (Entity)i.Obj).Where(e => invisible || e.Visible);

        /// <summary>Entities under p, nearest first (within the pick tolerance).</summary>
        internal List<Entity> At(Point3d p)
            => ModelSpace().Reverse().Select(e => (e, d: e.Distance(p))).Where(x => x.d <= Host.PickTolerance).OrderBy(x => x.d).Select(x => x.e).ToList();

        /// <summary>Tells PointMonitor handlers about an input point, as a mouse at that point would.</summary>
        internal void Hover(Point3d p)
            => PointMonitor?.Invoke(this, new PointMonitorEventArgs(new InputPointContext(At(p).Select(e => new FullSubentityPath(new[] { e.ObjectId })).ToArray())));

        internal static bool TryPoint(string s, out Point3d p)
        {
            var n = s.Split(','); var v = new double[3]; p = default(Point3d);
            if (n.Length < 2 || n.Length > 3) return false;
            for (int i = 0; i < n.Length; i++) if (!double.TryParse(n[i], NumberStyles.Float, CultureInfo.InvariantCulture, out v[i])) return false;
            p = new Point3d(v[0], v[1], v[2]); return true;
        }

        /// <summary>Takes a point from the input: Enter gives None, *Cancel* or the end of input Cancel.</summary>
        internal static PromptPointResult Point(string message)
        {
            while (true)
            {
                var line = Host.Ask(message);
                if (line == null) return new PromptPointResult(PromptStatus.Cancel, default(Point3d));
                if (line == "") return new PromptPointResult(PromptStatus.None, default(Point3d));
                if (TryPoint(line, out var p)) { Application.DocumentManager.MdiActiveDocument?.Editor.Hover(p); return new PromptPointResult(PromptStatus.OK, p); }
                Host.Print("Invalid point.\n");
            }
        }

        /// <summary>
        /// BasePoint and UseBasePoint are ignored, so no rubber-band line is drawn from the base
        /// point as AutoCAD draws it.
        /// </summary>
        public PromptPointResult GetPoint(PromptPointOptions options) => Point(options.Message);

        /// <summary>A typed line: Enter gives OK with "", *Cancel* Cancel. Without AllowSpaces a
        /// space ends the string, as Enter does, and what follows it is the next input.</summary>
        public PromptResult GetString(PromptStringOptions options)
        {
            var line = Host.Ask(options.Message);
            if (line == null) return new PromptResult(PromptStatus.Cancel);
            int sp = options.AllowSpaces ? -1 : line.IndexOf(' ');
            if (sp >= 0) { Host.Unread(line.Substring(sp + 1)); line = line.Substring(0, sp); }
            return new PromptResult(PromptStatus.OK, line);
        }

        public PromptEntityResult GetEntity(PromptEntityOptions options)
        {
            while (true)
            {
                var line = Host.Ask(options.Message);
                if (line == null) return new PromptEntityResult(PromptStatus.Cancel, default(ObjectId));
                if (line == "") return new PromptEntityResult(PromptStatus.None, default(ObjectId));
                if (!TryPoint(line, out var p)) { Host.Print("Invalid point.\n"); continue; }
                Hover(p);
                var e = At(p).FirstOrDefault();
                if (e == null) Host.Print("Nothing selected.\n");
                else if (options.Allowed.Count > 0 && !options.Allowed.Any(a => a.exact ? e.GetType() == a.type : a.type.IsInstanceOfType(e)))
                    Host.Print(options.Reject + "\n");
                else return new PromptEntityResult(PromptStatus.OK, e.ObjectId);
            }
        }

        /// <summary>Picks or ALL, one a line, ended by an empty line; what the filter lets through is selected.</summary>
        public PromptSelectionResult GetSelection(SelectionFilter filter)
        {
            var picked = new List<Entity>();
            while (true)
            {
                var line = Host.Ask("Select objects: ");
                if (line == null) return new PromptSelectionResult(PromptStatus.Cancel, null);
                if (line == "") break;
                if (line.Equals("ALL", StringComparison.OrdinalIgnoreCase)) picked.AddRange(ModelSpace());
                else if (TryPoint(line, out var p)) { Hover(p); picked.AddRange(At(p).Take(1)); }
                else { Host.Print("Invalid selection\n"); continue; }
                Host.Print(picked.Distinct().Count() + " found\n");
            }
            return Result(picked.Distinct(), filter);
        }

        /// <summary>
        /// Only model space is scanned; AutoCAD's SelectAll also finds entities in paper space
        /// layouts.
        /// </summary>
        public PromptSelectionResult SelectAll(SelectionFilter filter) => Result(ModelSpace(true), filter);

        static PromptSelectionResult Result(IEnumerable<Entity> ents, SelectionFilter filter)
        {
            var ids = ents.Where(e => filter == null || filter.Matches(e)).Select(e => e.ObjectId).ToArray();
            return ids.Length == 0 ? new PromptSelectionResult(PromptStatus.Error, null) : new PromptSelectionResult(PromptStatus.OK, new SelectionSet(ids));
        }

        /// <summary>The sampler takes the next input point; the jig then updates or draws itself
        /// once, and that point ends the drag (a click).</summary>
        public PromptResult Drag(Jig jig)
        {
            var prompts = new JigPrompts();
            var s = jig.DoSampler(prompts);
            var r = prompts.Last ?? new PromptPointResult(PromptStatus.Error, default(Point3d));
            if (r.Status != PromptStatus.OK) return r;
            if (s == SamplerStatus.Cancel) return new PromptPointResult(PromptStatus.Cancel, r.Value);
            if (s == SamplerStatus.OK) jig.Redraw();
            return r;
        }
    }
}
