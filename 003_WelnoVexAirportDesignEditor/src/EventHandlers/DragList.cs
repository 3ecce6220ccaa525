/*
 * Keeps one static, process-wide list of shapes. Add and AddRange skip nulls and shapes already
 * present, so each shape appears at most once, and Remove ignores null or absent shapes.
 */
namespace WelnoVex.AirportDesignEditor.EventHandlers
{
    using System.Collections.Generic;
    using Shapes;

    public static class DragList
    {
        /// <summary>
        /// Each item goes through Add, so nulls and duplicates are dropped, including duplicates
        /// within the input itself.
        /// </summary>
        public static void AddRange( List<SYRITIAShapeBase> items )
        {
            foreach ( var shape in items )
            {
                Add( shape );
            }
        }

        public static void Add( SYRITIAShapeBase item )
        {
            if ( item == null )
            {
                return;
            }
            if ( list.Contains( item ) == false )
            {
                list.Add( item );
            }
        }

        public static void Clear()
        {
            list.Clear();
        }

        public static void Remove( SYRITIAShapeBase item )
        {
            if ( item == null )
            {
                return;
            }
            if ( list.Contains( item ) )
            {
                list.Remove( item );
            }
        }

        /// <summary>
        /// Returns the live backing list, not a copy, so it reflects later Add, Remove and Clear
        /// calls.
        /// </summary>
        public static List<SYRITIAShapeBase> List
        {
            get { return list; }
        }

        private static readonly List<SYRITIAShapeBase> list = new List<SYRITIAShapeBase>();

        public static int Count
        {
            get { return list.Count; }
        }
    }
}
