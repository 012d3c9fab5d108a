// A plain stand-in for AutoCAD's .NET API (DatabaseServices: ids, objects, the in-memory Database,
// transactions, symbol tables, dictionaries, XData), written for this project. No DWG reader or writer.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using Autodesk.AutoCAD.Geometry;
using Autodesk.AutoCAD.Runtime;
using Autodesk.AutoCAD.Colors;

[assembly: System.Runtime.CompilerServices.InternalsVisibleTo("acadrun")]

namespace Autodesk.AutoCAD.DatabaseServices
{
    public enum OpenMode { ForRead = 0, ForWrite = 1 }
    public enum DuplicateRecordCloning { NotApplicable = 0, Ignore = 1, Replace = 2, MangleName = 4, Merge = 5 }
    public enum DwgVersion { Current = 33, Newest = 35 }
    public enum FindFileHint { Default = 0, FontFile = 1 }
    public enum UnitsValue { Undefined = 0, Feet = 2, Millimeters = 4, Meters = 6 }

    public partial struct Handle
    {
        public Handle(long value) { Value = value; }
        public long Value { get; }
        public override string ToString() => Value.ToString("X");
        public static bool operator ==(Handle a, Handle b) => a.Value == b.Value;
        public static bool operator !=(Handle a, Handle b) => a.Value != b.Value;
        public override bool Equals(object o) => o is Handle h && h.Value == Value;
        public override int GetHashCode() => Value.GetHashCode();
    }

    /// <summary>Refers to an object in an in-memory database.</summary>
    public partial struct ObjectId : IComparable<ObjectId>
    {
        internal readonly DBObject obj;
        internal ObjectId(DBObject o) { obj = o; }
        public static ObjectId Null => new ObjectId(null);
        public bool IsNull => obj == null;
        public bool IsValid => obj != null && obj.Database != null;
        public bool IsErased => obj != null && obj.IsErased;
        public Database Database => obj?.Database;
        public Handle Handle => obj == null ? new Handle(0) : obj.Handle;
        public long OldId => obj == null ? 0 : obj.Handle.Value;
        public IntPtr OldIdPtr => new IntPtr(OldId);
        public RXClass ObjectClass => obj == null ? null : RXClass.GetClass(obj.GetType());
        public DBObject GetObject(OpenMode mode) => GetObject(mode, false, false);
        public DBObject GetObject(OpenMode mode, bool openErased) => GetObject(mode, openErased, false);
        public DBObject GetObject(OpenMode mode, bool openErased, bool forceOpenOnLockedLayer)
        {
            if (obj == null) throw new Runtime.Exception(ErrorStatus.NullObjectId);
            var tr = obj.Database?.TransactionManager.TopTransaction;
            if (tr != null) return tr.GetObject(this, mode, openErased, forceOpenOnLockedLayer);
            return obj.OpenFor(mode, openErased);
        }
        [Obsolete] public DBObject Open(OpenMode mode) => GetObject(mode);
        [Obsolete] public DBObject Open(OpenMode mode, bool openErased) => GetObject(mode, openErased);
        [Obsolete] public DBObject Open(OpenMode mode, bool openErased, bool force) => GetObject(mode, openErased, force);
        public static bool operator ==(ObjectId a, ObjectId b) => ReferenceEquals(a.obj, b.obj);
        public static bool operator !=(ObjectId a, ObjectId b) => !ReferenceEquals(a.obj, b.obj);
        public static bool operator <(ObjectId a, ObjectId b) => a.OldId < b.OldId;
        public static bool operator >(ObjectId a, ObjectId b) => a.OldId > b.OldId;
        public int CompareTo(ObjectId o) => OldId.CompareTo(o.OldId);
        public override bool Equals(object o) => o is ObjectId i && ReferenceEquals(i.obj, obj);
        public override int GetHashCode() => obj == null ? 0 : obj.GetHashCode();
        public override string ToString() => "(" + OldId + ")";
    }

    public partial class DBObject : GraphicsInterface.Drawable
    {
        internal Database db;
        internal long handle;
        internal ObjectId ownerId;
        internal bool erased;
        internal OpenMode openMode = OpenMode.ForWrite;
        internal List<TypedValue> xdata = new List<TypedValue>();
        internal ObjectId extDict;

        public ObjectId ObjectId => db == null ? ObjectId.Null : new ObjectId(this);
        public override ObjectId Id => ObjectId;
        public GraphicsInterface.Drawable Drawable => this;
        public ObjectId OwnerId { get => ownerId; set => ownerId = value; }
        public Database Database => db;
        public Handle Handle => new Handle(handle);
        public bool IsErased => erased;
        public bool IsWriteEnabled => openMode == OpenMode.ForWrite;
        public ObjectId ExtensionDictionary => extDict;
        public override bool IsPersistent => db != null;

        internal DBObject OpenFor(OpenMode mode, bool openErased)
        {
            if (erased && !openErased) throw new Runtime.Exception(ErrorStatus.WasErased);
            openMode = mode; return this;
        }

        public void UpgradeOpen()
        {
            db?.TransactionManager.TopTransaction?.Touch(this);
            openMode = OpenMode.ForWrite;
        }
        public void DowngradeOpen() { openMode = OpenMode.ForRead; }
        public void Close() { }
        public void Cancel() { }
        public void Erase() => Erase(true);
        public virtual void Erase(bool erasing)
        {
            db?.TransactionManager.TopTransaction?.Touch(this);
            erased = erasing;
            if (db != null) db.OnErased(this, erasing);
        }

        public ResultBuffer XData
        {
            get => xdata.Count == 0 ? null : new ResultBuffer(xdata.ToArray());
            set
            {
                // setting XData replaces the data of each application named in the new buffer; an app name alone clears it
                if (value == null) return;
                var arr = value.AsArray(); int i = 0;
                while (i < arr.Length)
                {
                    if (arr[i].TypeCode != (short)DxfCode.ExtendedDataRegAppName) { i++; continue; }
                    var app = Convert.ToString(arr[i].Value); int j = i + 1;
                    while (j < arr.Length && arr[j].TypeCode != (short)DxfCode.ExtendedDataRegAppName) j++;
                    if (db != null && !db.HasRegApp(app)) throw new Runtime.Exception(ErrorStatus.IllegalReplacement, "RegApp not registered: " + app);
                    RemoveXData(app);
                    if (j - i > 1) xdata.AddRange(arr.Skip(i).Take(j - i));
                    i = j;
                }
            }
        }
        private void RemoveXData(string app)
        {
            var r = new List<TypedValue>(); bool skip = false;
            foreach (var tv in xdata)
            {
                if (tv.TypeCode == (short)DxfCode.ExtendedDataRegAppName) skip = string.Equals(Convert.ToString(tv.Value), app, StringComparison.OrdinalIgnoreCase);
                if (!skip) r.Add(tv);
            }
            xdata = r;
        }
        public ResultBuffer GetXDataForApplication(string app)
        {
            var r = new List<TypedValue>(); bool take = false;
            foreach (var tv in xdata)
            {
                if (tv.TypeCode == (short)DxfCode.ExtendedDataRegAppName) take = string.Equals(Convert.ToString(tv.Value), app, StringComparison.OrdinalIgnoreCase);
                if (take) r.Add(tv);
            }
            return r.Count == 0 ? null : new ResultBuffer(r.ToArray());
        }

        public void CreateExtensionDictionary()
        {
            if (!extDict.IsNull) return;
            var d = new DBDictionary();
            if (db != null) { db.AddObject(d, ObjectId); db.TransactionManager.TopTransaction?.NoteNew(d); }
            extDict = d.ObjectId.IsNull ? new ObjectId(d) : d.ObjectId;
        }

        /// <summary>A copy that is not in any database.</summary>
        public override object Clone()
        {
            var c = (DBObject)Snapshot.Copy(this);
            c.db = null; c.handle = 0; c.ownerId = ObjectId.Null; c.erased = false; c.extDict = ObjectId.Null; c.openMode = OpenMode.ForWrite;
            return c;
        }
        public DBObject DeepClone(DBObject owner, IdMapping map, bool isPrimary)
        {
            var c = (DBObject)Clone();
            if (owner is BlockTableRecord b && c is Entity e) b.AppendEntity(e);
            else if (owner?.db != null) owner.db.AddObject(c, owner.ObjectId);
            map?.Add(new IdPair(ObjectId, c.ObjectId, true, isPrimary, true));
            return c;
        }
        public override string ToString() => GetType().FullName;

        public event ObjectEventHandler Modified;
        public event ObjectErasedEventHandler Erased;
        public event ObjectEventHandler Copied;
        internal void RaiseModified() => Modified?.Invoke(this, EventArgs.Empty);
    }

    public delegate void ObjectEventHandler(object sender, EventArgs e);
    public delegate void ObjectErasedEventHandler(object sender, ObjectErasedEventArgs e);
    public delegate void ObjectEventHandler2(object sender, ObjectEventArgs e);
    public partial class ObjectEventArgs : EventArgs
    {
        public ObjectEventArgs(DBObject o) { DBObject = o; }
        public DBObject DBObject { get; }
    }
    public partial class ObjectErasedEventArgs : EventArgs
    {
        public ObjectErasedEventArgs(DBObject o, bool erased) { DBObject = o; Erased = erased; }
        public DBObject DBObject { get; }
        public bool Erased { get; }
    }

    /// <summary>Copies of object state for cloning and for rolling back aborted transactions.</summary>
    internal static partial class Snapshot
    {
        private static readonly MethodInfo memberwise = typeof(object).GetMethod("MemberwiseClone", BindingFlags.Instance | BindingFlags.NonPublic);
        public static object Copy(object o)
        {
            var c = memberwise.Invoke(o, null);
            for (var t = o.GetType(); t != null && t != typeof(object); t = t.BaseType)
                foreach (var f in t.GetFields(BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.DeclaredOnly))
                {
                    var v = f.GetValue(c);
                    if (v == null || f.IsInitOnly) continue;
                    var ft = v.GetType();
                    if (ft.IsGenericType && (ft.GetGenericTypeDefinition() == typeof(List<>) || ft.GetGenericTypeDefinition() == typeof(Dictionary<,>) || ft.GetGenericTypeDefinition() == typeof(SortedDictionary<,>)))
                    {
                        if (ft.GetGenericTypeDefinition() == typeof(List<>)) f.SetValue(c, Activator.CreateInstance(ft, v));
                        else
                        {
                            var cmpProp = ft.GetProperty("Comparer");
                            f.SetValue(c, Activator.CreateInstance(ft, v, cmpProp.GetValue(v)));
                        }
                    }
                    else if (v is Entity3d g) f.SetValue(c, g.Clone());
                }
            return c;
        }
        public static void Restore(object target, object snap)
        {
            for (var t = target.GetType(); t != null && t != typeof(object); t = t.BaseType)
                foreach (var f in t.GetFields(BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.DeclaredOnly))
                    if (!f.IsInitOnly) f.SetValue(target, f.GetValue(snap));
        }
    }

    public partial class Transaction : RXObject, IDisposable
    {
        internal readonly TransactionManager tm;
        internal readonly Dictionary<DBObject, object> snaps = new Dictionary<DBObject, object>();
        internal readonly List<DBObject> created = new List<DBObject>();
        internal readonly HashSet<DBObject> opened = new HashSet<DBObject>();
        internal bool done;
        internal Transaction(TransactionManager m) { tm = m; }
        public TransactionManager TransactionManager => tm;

        internal void Touch(DBObject o)
        {
            if (o.db == null || snaps.ContainsKey(o) || created.Contains(o)) return;
            snaps[o] = Snapshot.Copy(o);
        }
        internal void NoteNew(DBObject o) { if (!created.Contains(o)) created.Add(o); }

        public DBObject GetObject(ObjectId id, OpenMode mode) => GetObject(id, mode, false, false);
        public DBObject GetObject(ObjectId id, OpenMode mode, bool openErased) => GetObject(id, mode, openErased, false);
        public DBObject GetObject(ObjectId id, OpenMode mode, bool openErased, bool forceOpenOnLockedLayer)
        {
            if (done) throw new Runtime.Exception(ErrorStatus.NoActiveTransactions);
            var o = id.obj;
            if (o == null) throw new Runtime.Exception(ErrorStatus.NullObjectId);
            if (o.erased && !openErased) throw new Runtime.Exception(ErrorStatus.WasErased);
            if (mode == OpenMode.ForWrite && !forceOpenOnLockedLayer && o is Entity e && e.OnLockedLayer())
                throw new Runtime.Exception(ErrorStatus.OnLockedLayer);
            if (mode == OpenMode.ForWrite) Touch(o);
            opened.Add(o);
            o.openMode = mode;
            return o;
        }
        public void AddNewlyCreatedDBObject(DBObject obj, bool add)
        {
            if (add) { NoteNew(obj); opened.Add(obj); }
            else if (obj.db != null) { obj.db.RemoveObject(obj); created.Remove(obj); }
        }
        public DBObjectCollection GetAllObjects() { var c = new DBObjectCollection(); foreach (var o in opened) c.Add(o); return c; }
        public void Commit()
        {
            if (done) throw new Runtime.Exception(ErrorStatus.NoActiveTransactions);
            done = true;
            var outer = tm.Pop(this);
            if (outer != null)
            {
                foreach (var kv in snaps) if (!outer.snaps.ContainsKey(kv.Key) && !outer.created.Contains(kv.Key)) outer.snaps[kv.Key] = kv.Value;
                foreach (var c in created) outer.NoteNew(c);
            }
            foreach (var o in opened)
            {
                // as on closing: a justified text takes its position from its alignment point
                if (o is DBText t && !t.IsDefaultAlignment && t.HorizontalMode != TextHorizontalMode.TextAlign && t.HorizontalMode != TextHorizontalMode.TextFit && o.db != null) t.AdjustAlignment(o.db);
                o.RaiseModified();
            }
        }
        public void Abort()
        {
            if (done) return;
            done = true;
            tm.Pop(this);
            foreach (var kv in snaps) Snapshot.Restore(kv.Key, kv.Value);
            for (int i = created.Count - 1; i >= 0; i--) created[i].db?.RemoveObject(created[i]);
        }
        public new void Dispose() { if (!done) Abort(); base.Dispose(); }
    }

    /// <summary>In this stand-in it works as a plain transaction.</summary>
    public partial class OpenCloseTransaction : Transaction
    {
        internal OpenCloseTransaction(TransactionManager m) : base(m) { }
    }

    public partial class TransactionManager : RXObject
    {
        internal readonly Database db;
        private readonly List<Transaction> stack = new List<Transaction>();
        internal TransactionManager(Database d) { db = d; }
        public Transaction StartTransaction() { var t = new Transaction(this); stack.Add(t); return t; }
        public OpenCloseTransaction StartOpenCloseTransaction() { var t = new OpenCloseTransaction(this); stack.Add(t); return t; }
        public Transaction TopTransaction => stack.Count == 0 ? null : stack[stack.Count - 1];
        internal Transaction Pop(Transaction t)
        {
            var i = stack.IndexOf(t); if (i < 0) return null;
            stack.RemoveRange(i, stack.Count - i);
            return TopTransaction;
        }
        public DBObject GetObject(ObjectId id, OpenMode mode) => GetObject(id, mode, false, false);
        public DBObject GetObject(ObjectId id, OpenMode mode, bool openErased) => GetObject(id, mode, openErased, false);
        public DBObject GetObject(ObjectId id, OpenMode mode, bool openErased, bool force)
        {
            var t = TopTransaction; if (t == null) throw new Runtime.Exception(ErrorStatus.NoActiveTransactions);
            return t.GetObject(id, mode, openErased, force);
        }
        public void AddNewlyCreatedDBObject(DBObject obj, bool add) => TopTransaction?.AddNewlyCreatedDBObject(obj, add);
        public void QueueForGraphicsFlush() { }
    }

    public sealed partial class Database : RXObject, IDisposable
    {
        internal readonly Dictionary<long, DBObject> objects = new Dictionary<long, DBObject>();
        private long nextHandle = 0x20;
        public Database() : this(true, true) { }
        public Database(bool buildDefaultDrawing, bool noDocument)
        {
            TransactionManager = new TransactionManager(this);
            BlockTableId = AddObject(new BlockTable(), ObjectId.Null);
            LayerTableId = AddObject(new LayerTable(), ObjectId.Null);
            TextStyleTableId = AddObject(new TextStyleTable(), ObjectId.Null);
            DimStyleTableId = AddObject(new DimStyleTable(), ObjectId.Null);
            LinetypeTableId = AddObject(new LinetypeTable(), ObjectId.Null);
            RegAppTableId = AddObject(new RegAppTable(), ObjectId.Null);
            ViewTableId = AddObject(new ViewTable(), ObjectId.Null);
            ViewportTableId = AddObject(new ViewportTable(), ObjectId.Null);
            UcsTableId = AddObject(new UcsTable(), ObjectId.Null);
            NamedObjectsDictionaryId = AddObject(new DBDictionary(), ObjectId.Null);
            var nod = (DBDictionary)NamedObjectsDictionaryId.obj;
            GroupDictionaryId = nod.SetAt("ACAD_GROUP", new DBDictionary());
            LayoutDictionaryId = nod.SetAt("ACAD_LAYOUT", new DBDictionary());
            MLeaderStyleDictionaryId = nod.SetAt("ACAD_MLEADERSTYLE", new DBDictionary());
            TableStyleDictionaryId = nod.SetAt("ACAD_TABLESTYLE", new DBDictionary());
            MLStyleDictionaryId = nod.SetAt("ACAD_MLINESTYLE", new DBDictionary());
            var bt = (BlockTable)BlockTableId.obj;
            var ms = new BlockTableRecord { Name = BlockTableRecord.ModelSpace };
            var ps = new BlockTableRecord { Name = BlockTableRecord.PaperSpace };
            bt.Add(ms); bt.Add(ps);
            var model = new Layout { LayoutName = "Model", TabOrder = 0 }; model.blockId = ms.ObjectId;
            ms.LayoutId = ((DBDictionary)LayoutDictionaryId.obj).SetAt("Model", model);
            var lay1 = new Layout { LayoutName = "Layout1", TabOrder = 1 }; lay1.blockId = ps.ObjectId;
            ps.LayoutId = ((DBDictionary)LayoutDictionaryId.obj).SetAt("Layout1", lay1);
            CurrentSpaceId = ms.ObjectId;
            var lt = (LinetypeTable)LinetypeTableId.obj;
            lt.Add(new LinetypeTableRecord { Name = "ByBlock" }); lt.Add(new LinetypeTableRecord { Name = "ByLayer" });
            Celtype = lt.Add(new LinetypeTableRecord { Name = "Continuous", AsciiDescription = "Solid line" });
            var l0 = new LayerTableRecord { Name = "0" }; l0.LinetypeObjectId = Celtype;
            Clayer = ((LayerTable)LayerTableId.obj).Add(l0);
            Textstyle = ((TextStyleTable)TextStyleTableId.obj).Add(new TextStyleTableRecord { Name = "Standard", FileName = "txt", TextSize = 0 });
            Dimstyle = ((DimStyleTable)DimStyleTableId.obj).Add(new DimStyleTableRecord { Name = "Standard" });
            ((RegAppTable)RegAppTableId.obj).Add(new RegAppTableRecord { Name = "ACAD" });
        }

        public TransactionManager TransactionManager { get; }
        public ObjectId BlockTableId { get; }
        public ObjectId LayerTableId { get; }
        public ObjectId TextStyleTableId { get; }
        public ObjectId DimStyleTableId { get; }
        public ObjectId LinetypeTableId { get; }
        public ObjectId RegAppTableId { get; }
        public ObjectId ViewTableId { get; }
        public ObjectId ViewportTableId { get; }
        public ObjectId UcsTableId { get; }
        public ObjectId NamedObjectsDictionaryId { get; }
        public ObjectId GroupDictionaryId { get; }
        public ObjectId LayoutDictionaryId { get; }
        public ObjectId MLeaderStyleDictionaryId { get; }
        public ObjectId TableStyleDictionaryId { get; }
        public ObjectId MLStyleDictionaryId { get; }
        public ObjectId CurrentSpaceId { get; set; }
        public ObjectId Clayer { get; set; }
        public ObjectId Textstyle { get; set; }
        public ObjectId Dimstyle { get; set; }
        public ObjectId Celtype { get; set; }
        public ObjectId Tablestyle { get; set; }
        public Color Cecolor { get; set; } = Color.FromColorIndex(ColorMethod.ByLayer, 256);
        public LineWeight Celweight { get; set; } = LineWeight.ByLayer;
        public double Celtscale { get; set; } = 1;
        public double Ltscale { get; set; } = 1;
        public double Textsize { get; set; } = 2.5;
        public double Dimscale { get; set; } = 1;
        public double Pdsize { get; set; }
        public int Pdmode { get; set; }
        public bool Orthomode { get; set; }
        public bool TileMode { get; set; } = true;
        public int Lunits { get; set; } = 2;
        public int Luprec { get; set; } = 4;
        public double Angbase { get; set; }
        public UnitsValue Insunits { get; set; } = UnitsValue.Millimeters;
        public MeasurementValue Measurement { get; set; } = MeasurementValue.Metric;
        public double Thickness { get; set; }
        public double Elevation { get; set; }
        public Point3d Insbase { get; set; }
        public Point3d Ucsorg { get; set; }
        public Vector3d Ucsxdir { get; set; } = Vector3d.XAxis;
        public Vector3d Ucsydir { get; set; } = Vector3d.YAxis;
        public string Filename { get; internal set; } = "";
        public bool CloseInput(bool closeFile) => true;

        public System.Drawing.Bitmap ThumbnailBitmap { get; set; }
        public Point3d Pextmin => Extmin;
        public Point3d Pextmax => Extmax;
        public Point3d Extmin => Ext().MinPoint;
        public Point3d Extmax => Ext().MaxPoint;
        private Extents3d Ext()
        {
            var e = new Extents3d(); bool any = false;
            foreach (var id in (BlockTableRecord)CurrentSpaceId.obj)
                if (id.obj is Entity en) { try { e.AddExtents(en.GeometricExtents); any = true; } catch (Runtime.Exception) { } }
            return any ? e : new Extents3d(new Point3d(1e20, 1e20, 1e20), new Point3d(-1e20, -1e20, -1e20));
        }
        /// <summary>Makes the style's values the current dimension variables: the style becomes current.</summary>
        public void SetDimstyleData(DimStyleTableRecord style) { if (!style.ObjectId.IsNull) Dimstyle = style.ObjectId; Dimscale = style.Dimscale; }

        /// <summary>Adds the named linetype (no .lin reader: the record gets the name and a plain description).</summary>
        public void LoadLineTypeFile(string linetypeName, string fileName)
        {
            var lt = (LinetypeTable)LinetypeTableId.obj;
            foreach (var name in linetypeName == "*" ? new[] { "DASHED", "HIDDEN", "CENTER", "DASHDOT", "PHANTOM", "DOT" } : new[] { linetypeName })
                if (!lt.Has(name)) { var r = new LinetypeTableRecord { Name = name, AsciiDescription = name + " (" + System.IO.Path.GetFileName(fileName) + ")" }; lt.Add(r); TransactionManager.TopTransaction?.NoteNew(r); }
        }

        internal ObjectId AddObject(DBObject o, ObjectId owner)
        {
            if (o.db == this) return o.ObjectId;
            if (o.db != null) throw new Runtime.Exception(ErrorStatus.IllegalReplacement, "object already in a database");
            o.db = this; o.handle = nextHandle++; o.ownerId = owner; o.erased = false;
            objects[o.handle] = o;
            ObjectAppended?.Invoke(this, new ObjectEventArgs(o));
            return o.ObjectId;
        }
        internal void RemoveObject(DBObject o)
        {
            if (o.db != this) return;
            (o.ownerId.obj as IOwner)?.Release(o);
            objects.Remove(o.handle);
            o.db = null; o.ownerId = ObjectId.Null;
        }
        internal void OnErased(DBObject o, bool erasing) { ObjectErased?.Invoke(this, new ObjectErasedEventArgs(o, erasing)); }
        internal void Swap(DBObject a, DBObject b)
        {
            // b takes a's place (handle, owner, container slot)
            var h = a.handle; var owner = a.ownerId;
            if (b.db == this) RemoveObject(b);
            (owner.obj as IOwner)?.Replace(a, b);
            objects[h] = b; b.db = this; b.handle = h; b.ownerId = owner;
            a.db = null; a.handle = 0; a.ownerId = ObjectId.Null;
        }
        internal bool HasRegApp(string name) => ((RegAppTable)RegAppTableId.obj).Has(name);

        public ObjectId GetObjectId(bool createIfNotFound, Handle h, int reserved)
        {
            if (objects.TryGetValue(h.Value, out var o)) return o.ObjectId;
            throw new Runtime.Exception(ErrorStatus.KeyNotFound);
        }
        public bool TryGetObjectId(Handle h, out ObjectId id)
        {
            id = objects.TryGetValue(h.Value, out var o) ? o.ObjectId : ObjectId.Null;
            return !id.IsNull;
        }

        /// <summary>Copies the source's model space into a new block definition.</summary>
        public ObjectId Insert(string blockName, Database source, bool preserveSourceDatabase)
        {
            var bt = (BlockTable)BlockTableId.obj;
            if (bt.Has(blockName)) return bt[blockName];
            var btr = new BlockTableRecord { Name = blockName, Origin = source.Insbase };
            var id = bt.Add(btr);
            TransactionManager.TopTransaction?.NoteNew(btr);
            var srcMs = (BlockTableRecord)((BlockTable)source.BlockTableId.obj)[BlockTableRecord.ModelSpace].obj;
            var map = new IdMapping();
            foreach (var eid in srcMs) if (eid.obj is Entity e && !e.erased) { var c = (Entity)e.Clone(); btr.AppendEntity(c); Translate(c, map); }
            return id;
        }
        public void Insert(Matrix3d transform, Database source, bool preserveSourceDatabase)
        {
            var ms = (BlockTableRecord)CurrentSpaceId.obj;
            var srcMs = (BlockTableRecord)((BlockTable)source.BlockTableId.obj)[BlockTableRecord.ModelSpace].obj;
            var map = new IdMapping();
            foreach (var eid in srcMs) if (eid.obj is Entity e && !e.erased) { var c = (Entity)e.Clone(); c.TransformBy(transform); ms.AppendEntity(c); Translate(c, map); }
        }
        public void DeepCloneObjects(ObjectIdCollection ids, ObjectId owner, IdMapping map, bool deferTranslation)
        {
            foreach (ObjectId id in ids) if (id.obj != null) id.obj.DeepClone(owner.obj, map, true);
        }
        public void WblockCloneObjects(ObjectIdCollection ids, ObjectId owner, IdMapping map, DuplicateRecordCloning cloning, bool deferTranslation)
        {
            map = map ?? new IdMapping();
            var target = owner.obj;
            // called on the source database (as AutoCAD code does): the clones go to the owner's database
            if (target?.db != null && target.db != this) { target.db.WblockCloneObjects(ids, owner, map, cloning, deferTranslation); return; }
            foreach (ObjectId id in ids)
            {
                var o = id.obj; if (o == null) continue;
                if (o is SymbolTableRecord r && target is SymbolTable owned)
                {
                    var st = (r.ownerId.obj is SymbolTable src ? TableLike(src) : null) ?? owned;
                    if (st.Has(r.Name))
                    {
                        var old = (SymbolTableRecord)st[r.Name].obj;
                        // Replace keeps the record (and its id) and takes the source's values
                        if (cloning == DuplicateRecordCloning.Replace) { Adopt(old, r, map); map.Add(new IdPair(id, old.ObjectId, true, true, true)); }
                        else map.Add(new IdPair(id, old.ObjectId, false, true, true));
                        continue;
                    }
                    var c = (SymbolTableRecord)r.Clone();
                    if (c is BlockTableRecord cb) cb.entities = new List<ObjectId>();
                    st.Add(c);
                    map.Add(new IdPair(id, c.ObjectId, true, true, true));
                    Adopt(c, r, map);
                }
                else { var c = o.DeepClone(target, map, true); Translate(c, map); }
            }
        }

        /// <summary>Gives the record the source record's values, block entities included, with ids moved into this database.</summary>
        private void Adopt(SymbolTableRecord into, SymbolTableRecord from, IdMapping map)
        {
            if (!ReferenceEquals(into.GetType(), from.GetType())) return;
            var keep = new object[] { into.db, into.handle, into.ownerId, into.erased, into.extDict };
            var entities = into is BlockTableRecord ib ? ib.entities : null;
            Snapshot.Restore(into, Snapshot.Copy(from));
            into.db = (Database)keep[0]; into.handle = (long)keep[1]; into.ownerId = (ObjectId)keep[2]; into.erased = (bool)keep[3]; into.extDict = (ObjectId)keep[4];
            if (into is BlockTableRecord nb)
            {
                nb.entities = entities ?? new List<ObjectId>(); nb.drawOrder = null;
                foreach (var eid in nb.entities) if (eid.obj != null) eid.obj.erased = true;
                nb.entities.Clear();
                foreach (var eid in (BlockTableRecord)from) if (eid.obj is Entity e) { var c = (Entity)e.Clone(); nb.AppendEntity(c); map.Add(new IdPair(eid, c.ObjectId, true, false, true)); Translate(c, map); }
            }
            Translate(into, map);
        }

        /// <summary>Points the object's ids that name another database at this one: through the mapping, else at the
        /// record of the same name (cloned here when missing).</summary>
        internal void Translate(DBObject o, IdMapping map)
        {
            for (var t = o.GetType(); t != null && t != typeof(object); t = t.BaseType)
                foreach (var f in t.GetFields(BindingFlags.Instance | BindingFlags.NonPublic | BindingFlags.Public | BindingFlags.DeclaredOnly))
                {
                    if (f.FieldType != typeof(ObjectId) || f.Name == "ownerId" || f.IsInitOnly) continue;
                    var id = (ObjectId)f.GetValue(o);
                    if (id.obj == null || id.obj.db == this || id.obj.db == null) continue;
                    if (map != null && map.Contains(id)) { f.SetValue(o, map[id].Value); continue; }
                    if (id.obj is SymbolTableRecord rec && rec.ownerId.obj is SymbolTable srcTable)
                    {
                        var table = TableLike(srcTable);
                        if (table == null) continue;
                        if (!table.Has(rec.Name)) WblockCloneObjects(new ObjectIdCollection(new[] { id }), table.ObjectId, map, DuplicateRecordCloning.Ignore, false);
                        f.SetValue(o, table[rec.Name]);
                    }
                }
        }
        private SymbolTable TableLike(SymbolTable src)
        {
            foreach (var tid in new[] { BlockTableId, LayerTableId, TextStyleTableId, DimStyleTableId, LinetypeTableId, RegAppTableId, ViewTableId, ViewportTableId, UcsTableId })
                if (tid.obj.GetType() == src.GetType()) return (SymbolTable)tid.obj;
            return null;
        }
        public void Purge(ObjectIdCollection ids)
        {
            // keep in the collection only the ids that nothing references
            foreach (var id in ids.Cast<ObjectId>().ToList()) if (IsReferenced(id)) ids.Remove(id);
        }
        public void Purge(ObjectIdGraph graph) { }
        private bool IsReferenced(ObjectId id)
        {
            foreach (var o in objects.Values)
            {
                if (o.erased) continue;
                if (o is Entity e && (e.layerId == id || e.linetypeId == id)) return true;
                if (o is BlockReference br && br.blockTableRecord == id) return true;
                if (o is DBText t && t.textStyleId == id) return true;
                if (o is MText m && m.textStyleId == id) return true;
                if (o is Dimension dm && dm.dimStyleId == id) return true;
            }
            return false;
        }

        /// <summary>Saved drawings of this process, by path, so that a later ReadDwgFile finds them.</summary>
        internal static readonly Dictionary<string, Database> saved = new Dictionary<string, Database>(StringComparer.OrdinalIgnoreCase);
        public void SaveAs(string fileName, DwgVersion version) => SaveAs(fileName, false, version, null);
        public void SaveAs(string fileName, bool bBakAndRename, DwgVersion version, object security)
        {
            var full = System.IO.Path.GetFullPath(fileName);
            saved[full] = Copy();
            System.IO.File.WriteAllText(full, "stand-in drawing (no DWG writer); entities:\r\n" + string.Join("\r\n", Listing()));
            Filename = full;
        }
        public void Save() { if (!string.IsNullOrEmpty(Filename)) SaveAs(Filename, DwgVersion.Current); }
        public void ReadDwgFile(string fileName, System.IO.FileShare share, bool allowCPConversion, string password) => Read(fileName);
        public void ReadDwgFile(string fileName, FileOpenMode mode, bool allowCPConversion, string password) => Read(fileName);
        private void Read(string fileName)
        {
            // no name (or none a path can have) is a file not found, as in AutoCAD
            var full = string.IsNullOrWhiteSpace(fileName) || fileName.IndexOfAny(System.IO.Path.GetInvalidPathChars()) >= 0 ? "" : System.IO.Path.GetFullPath(fileName);
            if (!System.IO.File.Exists(full)) throw new Runtime.Exception(ErrorStatus.FileNotFound, "eFileNotFound " + fileName);
            Filename = full;
            if (saved.TryGetValue(full, out var src)) Insert(Matrix3d.Identity, src, true);
            else AcStandIn.Host.ReadDrawingFile(this, full);
        }
        internal Database Copy() { var d = new Database(true, true); d.Insert(Matrix3d.Identity, this, true); return d; }
        internal IEnumerable<string> Listing()
        {
            foreach (var id in (BlockTableRecord)((BlockTable)BlockTableId.obj)[BlockTableRecord.ModelSpace].obj)
                if (id.obj is Entity e && !e.erased) yield return e.Describe();
        }
        public new void Dispose() { }

        public event ObjectEventHandler2 ObjectAppended;
        public event ObjectErasedEventHandler ObjectErased;
    }

    public enum MeasurementValue { English = 0, Metric = 1 }
    public enum FileOpenMode { OpenForReadAndAllShare = 3 }
    public partial class ObjectIdGraph { }

    public partial class HostApplicationServices
    {
        private static Database working;
        public static Database WorkingDatabase
        {
            get => working ?? (working = ApplicationServices.Application.DocumentManager.MdiActiveDocument?.Database);
            set => working = value;
        }
        public static HostApplicationServices Current { get; } = new HostApplicationServices();
        /// <summary>As the install does, the product key holds an Applications subkey for plug-ins' demand-load entries.</summary>
        private HostApplicationServices()
        {
            try { Microsoft.Win32.Registry.CurrentUser.CreateSubKey(MachineRegistryProductRootKey + @"\Applications")?.Close(); }
            catch (System.Exception) { }
        }

        public string MachineRegistryProductRootKey => @"Software\StandIn\AutoCAD\R24.0\ACAD-0001:409";
        public string Product => "AutoCAD stand-in";
        public string Program => "acad";
        public string FindFile(string fileName, Database db, FindFileHint hint)
        {
            if (System.IO.File.Exists(fileName)) return System.IO.Path.GetFullPath(fileName);
            var here = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, System.IO.Path.GetFileName(fileName));
            if (System.IO.File.Exists(here)) return here;
            throw new Runtime.Exception(ErrorStatus.FileNotFound, fileName);
        }
    }

    public static partial class SymbolUtilityServices
    {
        public const string BlockModelSpaceName = "*Model_Space";
        public static ObjectId GetBlockModelSpaceId(Database db) => ((BlockTable)db.BlockTableId.obj)[BlockModelSpaceName];
        private const string Bad = "<>/\\\":;?*|,=`";
        public static void ValidateSymbolName(string name, bool allowVerticalBar)
        {
            if (string.IsNullOrEmpty(name) || name.Length > 255 || name.Trim() != name) throw new Runtime.Exception(ErrorStatus.InvalidInput, "bad symbol name: " + name);
            foreach (var ch in name) if (Bad.IndexOf(ch) >= 0 && !(allowVerticalBar && ch == '|')) throw new Runtime.Exception(ErrorStatus.InvalidInput, "bad symbol name: " + name);
        }
    }

    // ---------- collections ----------

    public partial class ObjectIdCollection : IList, IDisposable, IEnumerable<ObjectId>
    {
        private readonly List<ObjectId> ids = new List<ObjectId>();
        public ObjectIdCollection() { }
        public ObjectIdCollection(ObjectId[] v) { ids.AddRange(v); }
        public int Count => ids.Count;
        public ObjectId this[int i] { get => ids[i]; set => ids[i] = value; }
        object IList.this[int i] { get => ids[i]; set => ids[i] = (ObjectId)value; }
        public int Add(ObjectId id) { ids.Add(id); return ids.Count - 1; }
        int IList.Add(object o) => Add((ObjectId)o);
        public void Remove(ObjectId id) => ids.Remove(id);
        void IList.Remove(object o) => ids.Remove((ObjectId)o);
        public bool Contains(ObjectId id) => ids.Contains(id);
        bool IList.Contains(object o) => o is ObjectId i && ids.Contains(i);
        public int IndexOf(ObjectId id) => ids.IndexOf(id);
        int IList.IndexOf(object o) => o is ObjectId i ? ids.IndexOf(i) : -1;
        public void Insert(int index, ObjectId id) => ids.Insert(index, id);
        void IList.Insert(int index, object o) => ids.Insert(index, (ObjectId)o);
        public void RemoveAt(int i) => ids.RemoveAt(i);
        public void Clear() => ids.Clear();
        public void CopyTo(ObjectId[] a, int i) => ids.CopyTo(a, i);
        void ICollection.CopyTo(Array a, int i) => ((ICollection)ids).CopyTo(a, i);
        public bool IsFixedSize => false;
        public bool IsReadOnly => false;
        public bool IsSynchronized => false;
        public object SyncRoot => this;
        public IEnumerator<ObjectId> GetEnumerator() => ids.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => ids.GetEnumerator();
        public void Dispose() { }
    }

    public partial class DBObjectCollection : IList, IDisposable, IEnumerable<DBObject>
    {
        private readonly List<DBObject> items = new List<DBObject>();
        public DBObjectCollection() { }
        public int Count => items.Count;
        public DBObject this[int i] { get => items[i]; set => items[i] = value; }
        object IList.this[int i] { get => items[i]; set => items[i] = (DBObject)value; }
        public int Add(DBObject o) { items.Add(o); return items.Count - 1; }
        int IList.Add(object o) => Add((DBObject)o);
        public void Remove(DBObject o) => items.Remove(o);
        void IList.Remove(object o) => items.Remove(o as DBObject);
        public bool Contains(DBObject o) => items.Contains(o);
        bool IList.Contains(object o) => items.Contains(o as DBObject);
        public int IndexOf(DBObject o) => items.IndexOf(o);
        int IList.IndexOf(object o) => items.IndexOf(o as DBObject);
        public void Insert(int i, DBObject o) => items.Insert(i, o);
        void IList.Insert(int i, object o) => items.Insert(i, (DBObject)o);
        public void RemoveAt(int i) => items.RemoveAt(i);
        public void Clear() => items.Clear();
        public void CopyTo(DBObject[] a, int i) => items.CopyTo(a, i);
        void ICollection.CopyTo(Array a, int i) => ((ICollection)items).CopyTo(a, i);
        public bool IsFixedSize => false;
        public bool IsReadOnly => false;
        public bool IsSynchronized => false;
        public object SyncRoot => this;
        public IEnumerator<DBObject> GetEnumerator() => items.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => items.GetEnumerator();
        public void Dispose() { }
    }

    public partial struct IdPair
    {
        public IdPair(ObjectId key, ObjectId value, bool isCloned, bool isPrimary, bool isOwnerXlated)
        { Key = key; Value = value; IsCloned = isCloned; IsPrimary = isPrimary; IsOwnerXlated = isOwnerXlated; }
        public ObjectId Key { get; }
        public ObjectId Value { get; }
        public bool IsCloned { get; }
        public bool IsPrimary { get; }
        public bool IsOwnerXlated { get; }
    }

    public partial class IdMapping : IEnumerable<IdPair>, IDisposable
    {
        private readonly Dictionary<ObjectId, IdPair> pairs = new Dictionary<ObjectId, IdPair>();
        public void Add(IdPair p) { pairs[p.Key] = p; }
        public IdPair this[ObjectId key] => pairs[key];
        public bool Contains(ObjectId key) => pairs.ContainsKey(key);
        public IdPair Lookup(ObjectId key) => pairs[key];
        public void Delete(ObjectId key) => pairs.Remove(key);
        public IEnumerator<IdPair> GetEnumerator() => pairs.Values.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
        public void Dispose() { }
    }

    // ---------- result buffers ----------

    public enum LispDataType
    {
        None = 5000, Double = 5001, Point2d = 5002, Int16 = 5003, Angle = 5004, Text = 5005, ObjectId = 5006,
        SelectionSet = 5007, Orientation = 5008, Point3d = 5009, Int32 = 5010, Void = 5014, Nil = 5019
    }

    public partial struct TypedValue
    {
        public TypedValue(int typeCode) { TypeCode = (short)typeCode; Value = null; }
        public TypedValue(int typeCode, object value) { TypeCode = (short)typeCode; Value = value; }
        public short TypeCode { get; }
        public object Value { get; }
        public override string ToString() => "(" + TypeCode + "," + Value + ")";
        public override bool Equals(object o) => o is TypedValue t && t.TypeCode == TypeCode && Equals(t.Value, Value);
        public override int GetHashCode() => TypeCode ^ (Value?.GetHashCode() ?? 0);
        public static bool operator ==(TypedValue a, TypedValue b) => a.Equals(b);
        public static bool operator !=(TypedValue a, TypedValue b) => !a.Equals(b);
    }

    public sealed partial class ResultBuffer : DisposableWrapper, IEnumerable<TypedValue>, IEnumerable
    {
        private readonly List<TypedValue> values = new List<TypedValue>();
        public ResultBuffer() { }
        public ResultBuffer(params TypedValue[] v) { if (v != null) values.AddRange(v); }
        public void Add(TypedValue v) => values.Add(v);
        public void Add(object v) => values.Add((TypedValue)v);
        public TypedValue[] AsArray() => values.ToArray();
        public ResultBufferEnumerator GetEnumerator() => new ResultBufferEnumerator(values);
        IEnumerator<TypedValue> IEnumerable<TypedValue>.GetEnumerator() => values.GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => values.GetEnumerator();
        public override string ToString() => "(" + string.Join(")(", values.Select(v => v.TypeCode + "," + v.Value)) + ")";
    }

    public partial class ResultBufferEnumerator : IEnumerator<TypedValue>
    {
        private readonly List<TypedValue> v; private int i = -1;
        internal ResultBufferEnumerator(List<TypedValue> values) { v = values; }
        public TypedValue Current => v[i];
        object IEnumerator.Current => v[i];
        public bool MoveNext() => ++i < v.Count;
        public void Reset() { i = -1; }
        public void Dispose() { }
    }

    public enum DxfCode
    {
        Invalid = -9999, Operator = -4, XDataStart = -3, End = -1, Start = 0, Text = 1, BlockName = 2,
        DimStyleName = 3, Description = 3, Handle = 5, LinetypeName = 6, DimBlk1 = 6, TextStyleName = 7, DimBlk2 = 7,
        LayerName = 8, Layer = 8, Elevation = 38, Thickness = 39, Real = 40, TxtSize = 40, ViewWidth = 41,
        ViewHeight = 45, LinetypeScale = 48, Angle = 50, Visibility = 60, LayerLinetype = 61, Color = 62, Int16 = 70,
        Int32 = 90, Subclass = 100, UcsOrg = 110, NormalX = 210, NormalY = 220, Bool = 290, LineWeight = 370,
        LayoutName = 410, ColorRgb = 420, ColorName = 430, Alpha = 440, Comment = 999, ExtendedDataAsciiString = 1000,
        ExtendedDataRegAppName = 1001, ExtendedDataHandle = 1005, ExtendedDataXCoordinate = 1010,
        ExtendedDataReal = 1040, ExtendedDataInteger16 = 1070, ExtendedDataInteger32 = 1071
    }

    // ---------- owners: symbol tables, block records, dictionaries ----------

    internal partial interface IOwner
    {
        void Release(DBObject o);
        void Replace(DBObject old, DBObject now);
    }

    public partial class SymbolTableRecord : DBObject
    {
        private string name = "";
        public string Name
        {
            get => name;
            set
            {
                if (db != null && ownerId.obj is SymbolTable t && !string.Equals(name, value, StringComparison.OrdinalIgnoreCase) && t.Has(value))
                    throw new Runtime.Exception(ErrorStatus.DuplicateRecordName, value);
                name = value;
            }
        }
        public bool IsDependent => name.Contains("|");
        public override string ToString() => name;
    }

    public partial class SymbolTable : DBObject, IEnumerable<ObjectId>, IEnumerable, IOwner
    {
        internal readonly List<ObjectId> records = new List<ObjectId>();
        public bool Has(string key) => Find(key) != null;
        public bool Has(ObjectId id) => records.Contains(id) && !id.IsErased;
        private SymbolTableRecord Find(string key)
        {
            foreach (var id in records) if (id.obj is SymbolTableRecord r && !r.erased && string.Equals(r.Name, key, StringComparison.OrdinalIgnoreCase)) return r;
            return null;
        }
        public ObjectId this[string key]
        {
            get { var r = Find(key); if (r == null) throw new Runtime.Exception(ErrorStatus.KeyNotFound, "eKeyNotFound: " + key); return r.ObjectId; }
        }
        public ObjectId Add(SymbolTableRecord r)
        {
            if (string.IsNullOrEmpty(r.Name)) throw new Runtime.Exception(ErrorStatus.InvalidInput, "record without a name");
            if (Has(r.Name)) throw new Runtime.Exception(ErrorStatus.DuplicateRecordName, r.Name);
            if (db == null) throw new Runtime.Exception(ErrorStatus.NoDatabase);
            // a dimension style always has a text style: the drawing's Standard one unless set
            if (r is DimStyleTableRecord ds && ds.Dimtxsty.IsNull && ((SymbolTable)db.TextStyleTableId.obj).Find("Standard") is SymbolTableRecord st) ds.Dimtxsty = st.ObjectId;
            var id = db.AddObject(r, ObjectId);
            records.Add(id);
            return id;
        }
        void IOwner.Release(DBObject o) => records.Remove(new ObjectId(o));
        void IOwner.Replace(DBObject old, DBObject now) { var i = records.IndexOf(new ObjectId(old)); if (i >= 0) records[i] = new ObjectId(now); }
        public IEnumerator<ObjectId> GetEnumerator() => records.Where(i => !i.IsErased).ToList().GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
    }

    public partial class BlockTable : SymbolTable { }
    public partial class LayerTable : SymbolTable
    {
    }
    public partial class TextStyleTable : SymbolTable { }
    public partial class DimStyleTable : SymbolTable { }
    public partial class LinetypeTable : SymbolTable { }
    public partial class RegAppTable : SymbolTable { }
    public partial class ViewTable : SymbolTable { }
    public partial class ViewportTable : SymbolTable { }
    public partial class UcsTable : SymbolTable { }

    public partial class BlockTableRecord : SymbolTableRecord, IEnumerable<ObjectId>, IEnumerable, IOwner
    {
        public const string ModelSpace = "*Model_Space";
        public const string PaperSpace = "*Paper_Space";
        internal List<ObjectId> entities = new List<ObjectId>();
        /// <summary>The dynamic properties the block declares, with their defaults (drawing line dynprop NAME value).</summary>
        internal List<DynamicBlockReferenceProperty> dynProps = new List<DynamicBlockReferenceProperty>();
        public Point3d Origin { get; set; }
        public string Comments { get; set; } = "";
        public string PathName { get; set; } = "";
        public UnitsValue Units { get; set; }
        public ObjectId LayoutId { get; set; }
        public bool IsLayout => Name.StartsWith("*Model_Space", StringComparison.OrdinalIgnoreCase) || Name.StartsWith("*Paper_Space", StringComparison.OrdinalIgnoreCase);
        public bool IsAnonymous => Name.StartsWith("*") && !IsLayout;
        public bool IsFromExternalReference { get; set; }
        public bool IsDynamicBlock => dynProps.Count > 0;
        public bool HasPreviewIcon => false;
        public System.Drawing.Bitmap PreviewIcon { get; set; }
        public ObjectId DrawOrderTableId
        {
            get { if (drawOrder == null) drawOrder = new DrawOrderTable(this); return drawOrder.ObjectId.IsNull && db != null ? db.AddObject(drawOrder, ObjectId) : drawOrder.ObjectId; }
        }
        internal DrawOrderTable drawOrder;
        public ObjectId AppendEntity(Entity e)
        {
            if (db == null) throw new Runtime.Exception(ErrorStatus.NoDatabase, "block record not in a database");
            var id = db.AddObject(e, ObjectId);
            entities.Add(id);
            if (e.layerId.IsNull) e.SetDatabaseDefaults(db);
            e.OnAppended();
            return id;
        }
        public ObjectIdCollection GetBlockReferenceIds(bool directOnly, bool forceValidity)
        {
            var r = new ObjectIdCollection();
            if (db != null) foreach (var o in db.objects.Values) if (o is BlockReference br && !br.erased && br.blockTableRecord == ObjectId) r.Add(br.ObjectId);
            return r;
        }
        public BlockTableRecordEnumerator GetEnumerator() => new BlockTableRecordEnumerator(entities.Where(i => !i.IsErased).ToList());
        IEnumerator<ObjectId> IEnumerable<ObjectId>.GetEnumerator() => GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
        void IOwner.Release(DBObject o) => entities.Remove(new ObjectId(o));
        void IOwner.Replace(DBObject old, DBObject now) { var i = entities.IndexOf(new ObjectId(old)); if (i >= 0) entities[i] = new ObjectId(now); }
        internal void MoveOrder(IEnumerable<ObjectId> ids, bool top)
        {
            var list = ids.Where(entities.Contains).ToList();
            foreach (var i in list) entities.Remove(i);
            if (top) entities.AddRange(list); else entities.InsertRange(0, list);
        }
    }

    public partial class BlockTableRecordEnumerator : IEnumerator<ObjectId>
    {
        private readonly List<ObjectId> ids; private int i = -1;
        internal BlockTableRecordEnumerator(List<ObjectId> l) { ids = l; }
        public ObjectId Current => ids[i];
        object IEnumerator.Current => ids[i];
        public bool MoveNext() => ++i < ids.Count;
        public void Reset() { i = -1; }
        public void Dispose() { }
    }

    public partial class DrawOrderTable : DBObject
    {
        private readonly BlockTableRecord owner;
        internal DrawOrderTable(BlockTableRecord b) { owner = b; }
        public void MoveToBottom(ObjectIdCollection ids) => owner.MoveOrder(ids, false);
        private void Place(ObjectIdCollection ids, ObjectId target, int after)
        {
            var list = ids.Cast<ObjectId>().Where(owner.entities.Contains).ToList();
            foreach (var i in list) owner.entities.Remove(i);
            var at = owner.entities.IndexOf(target); if (at < 0) at = owner.entities.Count - after;
            owner.entities.InsertRange(at + after, list);
        }
        public ObjectId BlockId => owner.ObjectId;
    }

    public partial class LayerTableRecord : SymbolTableRecord
    {
        public Color Color { get; set; } = Color.FromColorIndex(ColorMethod.ByAci, 7);
        public bool IsOff { get; set; }
        public bool IsFrozen { get; set; }
        public bool IsLocked { get; set; }
        public bool IsPlottable { get; set; } = true;
        public ObjectId LinetypeObjectId { get; set; }
        public LineWeight LineWeight { get; set; } = LineWeight.ByLineWeightDefault;
        public string Description { get; set; } = "";
        public Transparency Transparency { get; set; }
    }

    public partial class TextStyleTableRecord : SymbolTableRecord
    {
        public string FileName { get; set; } = "";
        public string BigFontFileName { get; set; } = "";
        public double TextSize { get; set; }
        public double XScale { get; set; } = 1;
        public bool IsShapeFile { get; set; }
        public bool IsVertical { get; set; }
        public GraphicsInterface.FontDescriptor Font { get; set; }
    }

    public partial class LinetypeTableRecord : SymbolTableRecord
    {
        private readonly List<double> dashes = new List<double>();
        public string AsciiDescription { get; set; } = "";
        public string Comments { get; set; } = "";
        public double PatternLength { get; set; }
        public int NumDashes { get => dashes.Count; set { while (dashes.Count < value) dashes.Add(0); while (dashes.Count > value) dashes.RemoveAt(dashes.Count - 1); } }
        public void SetDashLengthAt(int i, double v) => dashes[i] = v;
        public void SetShapeStyleAt(int i, ObjectId style) { }
        public void SetShapeOffsetAt(int i, Vector2d v) { }
        public void SetShapeScaleAt(int i, double s) { }
        public void SetShapeRotationAt(int i, double r) { }
        public void SetTextAt(int i, string t) { }
    }

    public partial class RegAppTableRecord : SymbolTableRecord { }

    public partial class AbstractViewTableRecord : SymbolTableRecord
    {
        public Point2d CenterPoint { get; set; }
        public double Height { get; set; } = 297;
        public double Width { get; set; } = 420;
        public Vector3d ViewDirection { get; set; } = Vector3d.ZAxis;
        public Point3d Target { get; set; }
        public double ViewTwist { get; set; }
    }
    public partial class ViewTableRecord : AbstractViewTableRecord { }

    public partial struct DBDictionaryEntry
    {
        public DBDictionaryEntry(string key, ObjectId value) { Key = key; Value = value; }
        public string Key { get; }
        public ObjectId Value { get; }
    }

    public partial class DBDictionary : DBObject, IEnumerable<DBDictionaryEntry>, IEnumerable, IOwner
    {
        internal Dictionary<string, ObjectId> entries = new Dictionary<string, ObjectId>(StringComparer.OrdinalIgnoreCase);
        internal List<string> order = new List<string>();
        public int Count => order.Count;
        public bool Contains(string key) => entries.ContainsKey(key) && !entries[key].IsErased;
        public bool Contains(ObjectId id) => entries.Values.Contains(id);
        public ObjectId GetAt(string key)
        {
            if (!Contains(key)) throw new Runtime.Exception(ErrorStatus.KeyNotFound, key);
            return entries[key];
        }
        public ObjectId this[string key] => GetAt(key);
        public ObjectId SetAt(string key, DBObject value)
        {
            if (db == null) throw new Runtime.Exception(ErrorStatus.NoDatabase, "dictionary not in a database");
            if (entries.TryGetValue(key, out var old) && old.obj != value) { old.obj?.Erase(); order.Remove(key); }
            var id = db.AddObject(value, ObjectId);
            var k = order.FirstOrDefault(o => string.Equals(o, key, StringComparison.OrdinalIgnoreCase));
            if (k == null) order.Add(key);
            entries[key] = id;
            return id;
        }
        public ObjectId Remove(string key)
        {
            if (!entries.TryGetValue(key, out var id)) throw new Runtime.Exception(ErrorStatus.KeyNotFound, key);
            entries.Remove(key); order.RemoveAll(o => string.Equals(o, key, StringComparison.OrdinalIgnoreCase));
            return id;
        }
        public void Remove(ObjectId id) { var k = NameAt(id); if (k != null) Remove(k); }
        public string NameAt(ObjectId id) => entries.Where(kv => kv.Value == id).Select(kv => kv.Key).FirstOrDefault();
        public DbDictionaryEnumerator GetEnumerator() => new DbDictionaryEnumerator(order.Where(Contains).Select(k => new DBDictionaryEntry(k, entries[k])).ToList());
        IEnumerator<DBDictionaryEntry> IEnumerable<DBDictionaryEntry>.GetEnumerator() => GetEnumerator();
        IEnumerator IEnumerable.GetEnumerator() => GetEnumerator();
        void IOwner.Release(DBObject o) { var k = NameAt(new ObjectId(o)); if (k != null) Remove(k); }
        void IOwner.Replace(DBObject old, DBObject now) { var k = NameAt(new ObjectId(old)); if (k != null) entries[k] = new ObjectId(now); }
    }

    public partial class DbDictionaryEnumerator : IEnumerator<DBDictionaryEntry>
    {
        private readonly List<DBDictionaryEntry> e; private int i = -1;
        internal DbDictionaryEnumerator(List<DBDictionaryEntry> l) { e = l; }
        public DBDictionaryEntry Current => e[i];
        object IEnumerator.Current => e[i];
        public bool MoveNext() => ++i < e.Count;
        public void Reset() { i = -1; }
        public void Dispose() { }
    }

    public partial class Xrecord : DBObject
    {
        public ResultBuffer Data { get => data == null ? null : new ResultBuffer(data.ToArray()); set => data = value == null ? null : new List<TypedValue>(value.AsArray()); }
        internal List<TypedValue> data;
    }

    public partial class Group : DBObject
    {
        internal List<ObjectId> ids = new List<ObjectId>();
        public Group() { }
        public Group(string description, bool selectable) { Description = description; Selectable = selectable; }
        public string Description { get; set; }
        public bool Selectable { get; set; } = true;
        public string Name => (ownerId.obj as DBDictionary)?.NameAt(ObjectId) ?? "";
        public bool IsAnonymous => Name.StartsWith("*");
        public void Append(ObjectId id) { if (!ids.Contains(id)) ids.Add(id); }
        public void InsertAt(int index, ObjectId id) { if (!ids.Contains(id)) ids.Insert(index, id); }
        /// <summary>Inserts the ids not yet in the group at index, in their order.</summary>
        public void InsertAt(int index, ObjectIdCollection c)
        {
            foreach (ObjectId id in c.Cast<ObjectId>().Reverse()) InsertAt(index, id);
        }
        public void Append(ObjectIdCollection c) { foreach (ObjectId id in c) Append(id); }
        public void Remove(ObjectId id) => ids.Remove(id);
        public void Remove(ObjectIdCollection c) { foreach (ObjectId id in c) ids.Remove(id); }
        public void Clear() => ids.Clear();
        public bool Has(Entity e) => ids.Contains(e.ObjectId);
        public ObjectId[] GetAllEntityIds() => ids.Where(i => !i.IsErased).ToArray();
    }

    public partial class Layout : PlotSettings
    {
        internal ObjectId blockId;
        public string LayoutName { get; set; }
        public int TabOrder { get; set; }
        public ObjectId BlockTableRecordId => blockId;
        public bool ModelType => string.Equals(LayoutName, "Model", StringComparison.OrdinalIgnoreCase);
        public void Initialize() { }
    }

    public partial class PlotSettings : DBObject
    {
        public PlotSettings() { }
        public PlotSettings(bool modelType) { }
        public string PlotConfigurationName { get; internal set; } = "";
        public string CanonicalMediaName { get; internal set; } = "";
        public string CurrentStyleSheet { get; internal set; } = "";
        public bool PlotCentered { get; internal set; }
        public Extents2d PlotWindowArea { get; internal set; }
        public void CopyFrom(RXObject other) { }
    }

    public partial class LayoutManager : RXObject
    {
        public static LayoutManager Current { get; } = new LayoutManager();
        private Database Db => HostApplicationServices.WorkingDatabase;
        public string CurrentLayout
        {
            get { var d = (DBDictionary)Db.LayoutDictionaryId.obj; foreach (var e in d) if (((Layout)e.Value.obj).blockId == Db.CurrentSpaceId) return e.Key; return "Model"; }
            set { Db.CurrentSpaceId = ((Layout)GetLayoutId(value).obj).blockId; }
        }
        public ObjectId GetLayoutId(string name) => ((DBDictionary)Db.LayoutDictionaryId.obj).GetAt(name);
        public bool LayoutExists(string name) => ((DBDictionary)Db.LayoutDictionaryId.obj).Contains(name);
    }
}
