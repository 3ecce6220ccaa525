using System;
using System.Collections.Generic;
using System.Linq;
using System.Reflection;
using WelnoVex.Flightsim.Helpers;
using WelnoVex.Flightsim.Enumerations;
using WelnoVex.Flightsim.Types;

namespace WelnoVex.Flightsim.Scenery.SceneryObject
{
    /// <summary>
    /// The base of every object that a scenery file holds; the plug-in contract passes objects
    /// as this type. Objects form a tree: a file holds airports and other objects, an airport
    /// holds its runways, taxiways and the rest; Parent points one level up. The project file
    /// saves the whole tree, so every kind of object is serializable; Tag holds the editor's
    /// shape for the object and is not saved.
    /// </summary>
    [Serializable]
    public partial class SceneryBase
    {
        public SceneryObjectType Type { get; set; }

        public string Name { get; set; } = string.Empty;

        public List<SceneryBase> Items { get; } = new List<SceneryBase>();

        public SceneryBase Parent { get; set; }

        public FSPoint Position { get; set; } = new FSPoint();

        public double Altitude { get; set; }

        public LockStatus LockStatus { get; set; }

        /// <summary>The object stays in the project but is left out when it is compiled.</summary>
        public bool SkipCompile { get; set; }

        [field: NonSerialized]
        public object Tag { get; set; }

        public bool RemoveItem(SceneryBase item)
        {
            return Items.Remove(item);
        }

        /// <summary>
        /// Moves Position to the mean of the items' positions (left as it is when there are no
        /// items) and returns it.
        /// </summary>
        public FSPoint Centroid()
        {
            if (Items.Count > 0)
            {
                Position = new FSPoint(Items.Average(item => item.Position.Latitude.Decimal),
                                       Items.Average(item => item.Position.Longitude.Decimal));
            }
            return Position;
        }

        /// <summary>Degrees true, clockwise from north; kinds that derive more from it override it.</summary>
        public virtual double Heading { get; set; }

        // Members below were appended for the navaids, approaches and scenery objects.

        /// <summary>The object comes from the simulator's own scenery.</summary>
        public bool IsStock { get; set; }

        /// <summary>Where the stock object stood before it was moved.</summary>
        public FSPoint StockLocation { get; set; }

        public string Comment { get; set; } = string.Empty;

        /// <summary>The object is left out of the compile whatever SkipCompile says.</summary>
        public bool ForceSkipCompile { get; set; }

        public bool Visible { get; set; } = true;

        /// <summary>The key under which lists of objects hold this one.</summary>
        public virtual string Key
        {
            get { return Type + "|" + Name; }
        }

        public virtual bool CanBeDeleted()
        {
            return !IsStock && LockStatus != LockStatus.Locked && LockStatus != LockStatus.StockLocked;
        }

        /// <summary>The distance from this object to point.</summary>
        public FSDimension Distance(FSPoint point)
        {
            return new FSDimension(FSMath.Distance(Position, point));
        }

        /// <summary>
        /// Inserts a new item of the named type (a class of this library, e.g. "Vertex") at
        /// index, at the position of the item it is inserted before, and returns it.
        /// </summary>
        public SceneryBase InsertItem(string typeName, int index)
        {
            var type = typeof(SceneryBase).Assembly.GetTypes().First(t => t.Name == typeName && typeof(SceneryBase).IsAssignableFrom(t));
            var item = (SceneryBase)Activator.CreateInstance(type);
            index = Math.Max(0, Math.Min(index, Items.Count));
            var near = index < Items.Count ? Items[index] : Items.LastOrDefault();
            if (near != null) item.Position = new FSPoint(near.Position.Latitude.Decimal, near.Position.Longitude.Decimal);
            item.Parent = this;
            Items.Insert(index, item);
            return item;
        }

        /// <summary>Which compiler builds the object: the SDK's BGL compiler unless it is one of part 001's ground objects.</summary>
        public SceneryFile.SceneryFile.FSCompiler Compiler { get; set; }

        /// <summary>Reads the object from its BGL record; the kinds that have one override it.</summary>
        public virtual void Decompile(byte[] bytes)
        {
        }

        [NonSerialized] private Dictionary<string, FSPropertiesView> views;

        /// <summary>Makes the named view, or refills the one made before: each readable property of the object with its value.</summary>
        public void GenerateView(string viewName)
        {
            views = views ?? new Dictionary<string, FSPropertiesView>();
            FSPropertiesView view;
            bool refill = views.TryGetValue(viewName, out view);
            if (!refill) views[viewName] = view = new FSPropertiesView { SceneryObject = this };
            foreach (var p in GetType().GetProperties().Where(p => p.CanRead && p.GetIndexParameters().Length == 0))
            {
                if (!refill) view.Properties.Add(new PropertyBagLib.PropertySpec(p.Name, p.PropertyType));
                view[p.Name] = p.GetValue(this);
            }
        }

        /// <summary>The view GenerateView made under viewName, made now if there is none.</summary>
        public FSPropertiesView GetView(string viewName)
        {
            if (views == null || !views.ContainsKey(viewName)) GenerateView(viewName);
            return views[viewName];
        }

        /// <summary>Whether other is the same kind of object, with the same name, at the same place and heading.</summary>
        public virtual bool IsDuplicateOf(SceneryBase other)
        {
            return other != null && other.Type == Type && other.Name == Name && Math.Abs(other.Heading - Heading) < 1e-6
                && Math.Abs(other.Position.Latitude.Decimal - Position.Latitude.Decimal) < 1e-9
                && Math.Abs(other.Position.Longitude.Decimal - Position.Longitude.Decimal) < 1e-9;
        }

        /// <summary>Adds a new item of the named type at the end of Items and returns it.</summary>
        public SceneryBase AddItem(string typeName)
        {
            return InsertItem(typeName, Items.Count);
        }

        [NonSerialized] private Stack<Dictionary<FieldInfo, object>> undoStates;
        [NonSerialized] private Stack<Dictionary<FieldInfo, object>> redoStates;

        /// <summary>
        /// Records the object's state before a change, so Undo can return to it; a new change
        /// drops what could be redone. cascade records the items too.
        /// </summary>
        public virtual void Do(bool cascade)
        {
            (undoStates = undoStates ?? new Stack<Dictionary<FieldInfo, object>>()).Push(Snapshot());
            redoStates?.Clear();
            if (cascade) foreach (var item in Items.ToList()) item.Do(true);
        }

        /// <summary>Returns to the state last recorded by Do; the present state can be redone.</summary>
        public virtual void Undo(bool cascade)
        {
            if (undoStates == null || undoStates.Count == 0) return;
            (redoStates = redoStates ?? new Stack<Dictionary<FieldInfo, object>>()).Push(Snapshot());
            Restore(undoStates.Pop());
            if (cascade) foreach (var item in Items.ToList()) item.Undo(true);
        }

        public virtual void Redo(bool cascade)
        {
            if (redoStates == null || redoStates.Count == 0) return;
            undoStates.Push(Snapshot());
            Restore(redoStates.Pop());
            if (cascade) foreach (var item in Items.ToList()) item.Redo(true);
        }

        private IEnumerable<FieldInfo> StateFields()
        {
            for (var t = GetType(); t != typeof(object); t = t.BaseType)
                foreach (var f in t.GetFields(BindingFlags.Instance | BindingFlags.Public | BindingFlags.NonPublic | BindingFlags.DeclaredOnly))
                    if (!f.IsNotSerialized && f.Name != "<Parent>k__BackingField") yield return f;
        }

        /// <summary>Field values: items as a list of the same objects, positions and child records as copies.</summary>
        private Dictionary<FieldInfo, object> Snapshot()
        {
            var state = new Dictionary<FieldInfo, object>();
            foreach (var f in StateFields())
            {
                var v = f.GetValue(this);
                state[f] = v is List<SceneryBase> list ? list.ToList() : Copy(v);
            }
            return state;
        }

        private void Restore(Dictionary<FieldInfo, object> state)
        {
            foreach (var entry in state)
            {
                if (entry.Value is List<SceneryBase> list)
                {
                    var items = (List<SceneryBase>)entry.Key.GetValue(this);
                    items.Clear();
                    items.AddRange(list);
                }
                else entry.Key.SetValue(this, Copy(entry.Value));
            }
        }

        private static object Copy(object value)
        {
            if (value is FSPoint p) return new FSPoint(p.Latitude.Decimal, p.Longitude.Decimal);
            // A runway's markings, lights, extensions and VASIs, which the properties dialog changes in place.
            if (value != null && !(value is SceneryBase) && value.GetType().Namespace.StartsWith("WelnoVex.Flightsim.Scenery"))
                return MemberwiseCloneMethod.Invoke(value, null);
            return value;
        }

        private static readonly MethodInfo MemberwiseCloneMethod = typeof(object).GetMethod("MemberwiseClone", BindingFlags.Instance | BindingFlags.NonPublic);
    }
}
