/*
 * Holds a SYRITIATaxinameType, an integer index and a name, all set once by the constructor and
 * exposed only through read-only properties.
 */
using WelnoVex.AirportDesignEditor.Enumerations;

namespace WelnoVex.AirportDesignEditor
	{
    public class SYRITIATaxiname
        {
        //-----------------------------------------------------------------------
        private SYRITIATaxinameType type;
        /// <summary>
        /// Stored as given: the constructor does no range or uniqueness check, so negative or
        /// repeated indexes are kept unchanged.
        /// </summary>
        private int index;
        private string name;

        //-----------------------------------------------------------------------
        public SYRITIATaxiname(SYRITIATaxinameType type, int index, string name)
            {
            this.type  = type;
            this.index = index;
            this.name  = name;
            }
        //-----------------------------------------------------------------------
        public override string ToString()
            {
            // Returning the name means anything that formats the object as text, such as a list
            // control, shows the name alone; a null name is returned as null.
            return name;
            }
        //-----------------------------------------------------------------------
        public string Name
            {
            get { return name; }
            }
        //-----------------------------------------------------------------------
        public int Index
            {
            get { return index; }
            }
        //-----------------------------------------------------------------------
        public SYRITIATaxinameType Type
            {
            get { return type; }
            }
        //-----------------------------------------------------------------------
        }
    }
