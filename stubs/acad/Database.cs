// Stand-in for AutoCAD's API, written for this project: runtime base types, the in-memory
// database, transactions, symbol tables and extended data (no AutoCAD code is used).
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Autodesk.AutoCAD.Geometry;
using Exception = Autodesk.AutoCAD.Runtime.Exception;

namespace Autodesk.AutoCAD.Runtime
{
    [AttributeUsage(AttributeTargets.Method, AllowMultiple = true)]
    public sealed class CommandMethodAttribute : Attribute
    {
        public CommandMethodAttribute(string globalName) { GlobalName = globalName; }
        public string GlobalName { get; }
    }

    /// <summary>Thrown as AutoCAD throws; Message is the error status name, e.g. "eKeyNotFound".</summary>
    public class Exception : System.Exception
    {
        public Exception(string message) : base(message) { }
    }

    public abstract class DisposableWrapper : IDisposable
    {
        public void Dispose() { Dispose(true); }
        protected virtual void Dispose(bool disposing) { }
    }

    public abstract class RXObject : DisposableWrapper
    {
        public virtual object Clone() => MemberwiseClone();
    }
}

namespace Autodesk.AutoCAD.DatabaseServices
{
    public enum OpenMode { ForRead = 0, ForWrite = 1 }
    public enum DxfCode { Operator = -4, Start = 0, ExtendedDataAsciiString = 1000, ExtendedDataRegAppName = 1001 }

    public struct Handle
    {
        internal readonly long Value;
        internal Handle(long v) { Value = v; }
        public override string ToString() => Value.ToString("X");
    }

    public struct ObjectId : IEquatable<ObjectId>
    {
        internal readonly DBObject Obj;
        internal ObjectId(DBObject o) { Obj = o; }
        public static ObjectId Null => default(ObjectId);
        public bool IsNull => Obj == null;
        /// <summary>
        /// Works with no open transaction, while AutoCAD's ObjectId.GetObject throws when there is
        /// no top transaction.
        /// </summary>
        public DBObject GetObject(OpenMode mode)
        {
            if (Obj == null) throw new Exception("eNullObjectId");
            if (Obj.IsErased) throw new Exception("eWasErased");
            return Obj;
        }
        public bool Equals(ObjectId o) => ReferenceEquals(Obj, o.Obj);
        public override bool Equals(object o) => o is ObjectId id && Equals(id);
        public override int GetHashCode() => Obj == null ? 0 : Obj.GetHashCode();
        public static bool operator ==(ObjectId a, ObjectId b) => a.Equals(b);
        public static bool operator !=(ObjectId a, ObjectId b) => !a.Equals(b);
        public override string ToString() => "(" + (Obj == null ? 0 : Obj.HandleValue) + ")";
    }

    public class ObjectIdCollection : IEnumerable
    {
        readonly List<ObjectId> ids;
        public ObjectIdCollection() { ids = new List<ObjectId>(); }
        public ObjectIdCollection(ObjectId[] value) { ids = new List<ObjectId>(value); }
        public IEnumerator GetEnumerator() => ids.GetEnumerator();
    }

    public struct TypedValue
    {
        public TypedValue(int typeCode, object value) { TypeCode = (short)typeCode; Value = value; }
        public short TypeCode { get; }
        public object Value { get; }
        public override string ToString() => "(" + TypeCode + "," + Value + ")";
    }

    public sealed class ResultBuffer : Runtime.DisposableWrapper, IEnumerable
    {
        internal readonly List<TypedValue> Items;
        public ResultBuffer(params TypedValue[] values) { Items = new List<TypedValue>(values ?? new TypedValue[0]); }
        public TypedValue[] AsArray() => Items.ToArray();
        public ResultBufferEnumerator GetEnumerator() => new ResultBufferEnumerator(Items);
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public sealed class ResultBufferEnumerator : IEnumerator
    {
        readonly List<TypedValue> items; int i = -1;
        internal ResultBufferEnumerator(List<TypedValue> l) { items = l; }
        public bool MoveNext() => ++i < items.Count;
        public TypedValue Current => items[i];
        object IEnumerator.Current => Current;
        public void Reset() { i = -1; }
    }

    public sealed class TransactionManager : Runtime.RXObject
    {
        internal readonly List<Transaction> Open = new List<Transaction>();
        internal Transaction Top => Open.Count == 0 ? null : Open[Open.Count - 1];
        public Transaction StartTransaction() { var t = new Transaction(this); Open.Add(t); return t; }
        public void AddNewlyCreatedDBObject(DBObject obj, bool add) => Top?.AddNewlyCreatedDBObject(obj, add);
    }

    /// <summary>Disposed without Commit, it undoes what was added or erased while it was open.</summary>
    public class Transaction : Runtime.RXObject
    {
        readonly TransactionManager tm;
        internal readonly List<Action> Undo = new List<Action>();
        bool ended;
        internal Transaction(TransactionManager m) { tm = m; }
        /// <summary>
        /// The open mode is ignored and the same object is returned for read or write, where
        /// AutoCAD opens it in the mode asked.
        /// </summary>
        public DBObject GetObject(ObjectId id, OpenMode mode) => id.GetObject(mode);
        /// <summary>
        /// Does nothing here, since AddObject already records the rollback on the top transaction;
        /// in AutoCAD this call is what puts a new object under the transaction.
        /// </summary>
        public void AddNewlyCreatedDBObject(DBObject obj, bool add) { }
        public void Commit()
        {
            if (ended) throw new Exception("eNotTopTransaction");
            // Removes this transaction wherever it sits in the list, so one that is not on top can
            // commit here; AutoCAD throws eNotTopTransaction for that.
            ended = true; tm.Open.Remove(this);
            tm.Top?.Undo.AddRange(Undo);
        }
        protected override void Dispose(bool disposing)
        {
            if (ended) return;
            ended = true;
            for (int i = Undo.Count - 1; i >= 0; i--) Undo[i]();
            tm.Open.Remove(this);
        }
    }

    public class Database : Runtime.RXObject
    {
        long nextHandle = 1;
        public Database(bool buildDefaultDrawing, bool noDocument)
        {
            TransactionManager = new TransactionManager();
            if (buildDefaultDrawing) BuildDefault();
        }

        void BuildDefault()
        {
            BlockTableId = AddObject(new BlockTable(), null);
            LayerTableId = AddObject(new LayerTable(), null);
            RegAppTableId = AddObject(new RegAppTable(), null);
            Blocks.Add(new BlockTableRecord { Name = BlockTableRecord.ModelSpace });
            Blocks.Add(new BlockTableRecord { Name = BlockTableRecord.PaperSpace });
            Clayer = ((LayerTable)LayerTableId.Obj).Add(new LayerTableRecord { Name = "0" });
            ((RegAppTable)RegAppTableId.Obj).Add(new RegAppTableRecord { Name = "ACAD" });
        }

        /// <summary>Gives obj its id and handle and puts it in its owner's list; a rollback erases it.
        /// Erased objects stay in the lists, unseen.</summary>
        internal ObjectId AddObject(DBObject obj, List<ObjectId> owner)
        {
            if (obj.Database != null) throw new Exception("eAlreadyInDb");
            obj.Database = this; obj.HandleValue = nextHandle++; obj.id = new ObjectId(obj);
            owner?.Add(obj.id);
            TransactionManager.Top?.Undo.Add(() => obj.IsErased = true);
            return obj.id;
        }

        internal BlockTable Blocks => (BlockTable)BlockTableId.Obj;
        internal BlockTableRecord Space(string name) => (BlockTableRecord)Blocks[name].Obj;

        public TransactionManager TransactionManager { get; }
        public ObjectId BlockTableId { get; private set; }
        public ObjectId LayerTableId { get; private set; }
        public ObjectId RegAppTableId { get; private set; }
        public ObjectId Clayer { get; set; }
        public bool TileMode { get; set; } = true;
        public ObjectId CurrentSpaceId => Blocks[TileMode ? BlockTableRecord.ModelSpace : BlockTableRecord.PaperSpace];
        public Point3d Extmin => SpaceExtents(BlockTableRecord.ModelSpace).MinPoint;
        public Point3d Extmax => SpaceExtents(BlockTableRecord.ModelSpace).MaxPoint;
        public Point3d Pextmin => SpaceExtents(BlockTableRecord.PaperSpace).MinPoint;
        public Point3d Pextmax => SpaceExtents(BlockTableRecord.PaperSpace).MaxPoint;

        /// <summary>Extents of a space's visible entities; an empty space gives min 1e20 and max -1e20 as AutoCAD does.</summary>
        Extents3d SpaceExtents(string space)
        {
            var e = new Extents3d(new Point3d(1e20, 1e20, 1e20), new Point3d(-1e20, -1e20, -1e20));
            foreach (ObjectId id in Space(space))
                if (id.Obj is Entity en && en.Visible) foreach (var p in en.Corners()) e.Add(p);
            return e;
        }

        /// <summary>
        /// No effect here; AutoCAD stops or restarts undo recording for the database.
        /// </summary>
        public void DisableUndoRecording(bool disable) { }

        /// <summary>DWG cannot be parsed here: a file that exists reads as an empty drawing.</summary>
        public void ReadDwgFile(string fileName, FileShare mode, bool allowCPConversion, string password)
        {
            if (!File.Exists(fileName)) throw new Exception("eFileNotFound");
            if (BlockTableId.IsNull) BuildDefault();
        }

        /// <summary>Makes (or redefines) block blockName from the source drawing's model space.</summary>
        public ObjectId Insert(string blockName, Database dataBase, bool preserveSourceDatabase)
        {
            BlockTableRecord btr;
            if (Blocks.Has(blockName))
            {
                btr = (BlockTableRecord)Blocks[blockName].Obj;
                foreach (var id in btr.ToList()) id.Obj.Erase();
            }
            else Blocks.Add(btr = new BlockTableRecord { Name = blockName });
            // Only layer and registered application records are brought across, and a name already
            // present keeps the target's record; AutoCAD also copies the other tables and nested
            // blocks that the entities use.
            foreach (var t in new[] { (dataBase.LayerTableId, LayerTableId), (dataBase.RegAppTableId, RegAppTableId) })
                foreach (ObjectId id in (SymbolTable)t.Item1.Obj)
                    if (!((SymbolTable)t.Item2.Obj).Has(((SymbolTableRecord)id.Obj).Name))
                        ((SymbolTable)t.Item2.Obj).Add((SymbolTableRecord)id.Obj.Clone());
            foreach (ObjectId id in dataBase.Space(BlockTableRecord.ModelSpace)) btr.AppendEntity((Entity)id.Obj.Clone());
            return btr.ObjectId;
        }
    }

    public abstract class SymbolTable : DBObject, IEnumerable<ObjectId>
    {
        internal readonly List<ObjectId> Records = new List<ObjectId>();
        ObjectId Find(string name) => Records.FirstOrDefault(i => !i.Obj.IsErased && string.Equals(((SymbolTableRecord)i.Obj).Name, name, StringComparison.OrdinalIgnoreCase));
        public bool Has(string name) => !Find(name).IsNull;
        public ObjectId this[string name] { get { var id = Find(name); if (id.IsNull) throw new Exception("eKeyNotFound"); return id; } }
        public ObjectId Add(SymbolTableRecord value)
        {
            if (string.IsNullOrEmpty(value.Name)) throw new Exception("eInvalidInput");
            if (Has(value.Name)) throw new Exception("eDuplicateRecordName");
            if (Database == null) throw new Exception("eNoDatabase");
            var id = Database.AddObject(value, Records);
            value.OwnerId = ObjectId;
            (value as BlockTableRecord)?.AdoptPending();
            return id;
        }
        public IEnumerator<ObjectId> GetEnumerator() => Records.Where(i => !i.Obj.IsErased).ToList().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public sealed class BlockTable : SymbolTable { }
    public sealed class LayerTable : SymbolTable { }
    public sealed class RegAppTable : SymbolTable { }

    public abstract class SymbolTableRecord : DBObject
    {
        public string Name { get; set; }
    }

    public sealed class RegAppTableRecord : SymbolTableRecord { }

    public sealed class LayerTableRecord : SymbolTableRecord
    {
        public Colors.Color Color { get; set; } = Colors.Color.FromColorIndex(Colors.ColorMethod.ByAci, 7);
        public bool IsOff { get; set; }
        public bool IsLocked { get; set; }
        public bool IsHidden { get; set; }
        public bool IsFrozen { get; set; }
    }

    public sealed class BlockTableRecord : SymbolTableRecord, IEnumerable<ObjectId>
    {
        public static string ModelSpace => "*Model_Space";
        public static string PaperSpace => "*Paper_Space";
        internal readonly List<ObjectId> Entities = new List<ObjectId>();
        readonly List<Entity> pending = new List<Entity>();
        public Point3d Origin { get; set; }
        public bool Explodable { get; set; } = true;

        /// <summary>A record not yet in a drawing keeps the entity until it is added to the block table.</summary>
        public ObjectId AppendEntity(Entity entity)
        {
            if (Database == null) { pending.Add(entity); return ObjectId.Null; }
            var id = Database.AddObject(entity, Entities);
            entity.OwnerId = ObjectId;
            if (entity.layer == null) entity.layer = Database.Clayer.IsNull ? "0" : ((SymbolTableRecord)Database.Clayer.Obj).Name;
            return id;
        }
        internal void AdoptPending() { foreach (var e in pending) AppendEntity(e); pending.Clear(); }
        public IEnumerator<ObjectId> GetEnumerator() => Entities.Where(i => !i.Obj.IsErased).ToList().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public abstract class AbstractViewTableRecord : SymbolTableRecord
    {
        public Point2d CenterPoint { get; set; }
        public double Height { get; set; } = 300;
        public double Width { get; set; } = 400;
        public Vector3d ViewDirection { get; set; } = Vector3d.ZAxis;
        public Point3d Target { get; set; }
        public double ViewTwist { get; set; }
    }

    public sealed class ViewTableRecord : AbstractViewTableRecord { }

    public static class SymbolUtilityServices
    {
        public static string GetBlockNameFromInsertPathName(string pathName)
            => Path.GetFileNameWithoutExtension(pathName.Substring(pathName.LastIndexOfAny(new[] { '\\', '/' }) + 1));
    }

    public struct Extents3d
    {
        Point3d min, max;
        public Extents3d(Point3d min, Point3d max) { this.min = min; this.max = max; }
        public Point3d MinPoint => min;
        public Point3d MaxPoint => max;
        internal void Add(Point3d p)
        {
            min = new Point3d(Math.Min(min.X, p.X), Math.Min(min.Y, p.Y), Math.Min(min.Z, p.Z));
            max = new Point3d(Math.Max(max.X, p.X), Math.Max(max.Y, p.Y), Math.Max(max.Z, p.Z));
        }
        internal IEnumerable<Point3d> Corners()
        {
            for (int i = 0; i < 8; i++)
                yield return new Point3d((i & 1) == 0 ? min.X : max.X, (i & 2) == 0 ? min.Y : max.Y, (i & 4) == 0 ? min.Z : max.Z);
        }
        /// <summary>Transforms the box and takes the axis-aligned box around the result.</summary>
        public void TransformBy(Matrix3d transform)
        {
            var c = Corners().Select(transform.Apply).ToList();
            min = c[0]; max = c[0];
            foreach (var p in c) Add(p);
        }
    }

    public struct FullSubentityPath
    {
        readonly ObjectId[] ids;
        internal FullSubentityPath(ObjectId[] ids) { this.ids = ids; }
        public ObjectId[] GetObjectIds() => ids;
    }
}
