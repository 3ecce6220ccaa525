// Stand-in for the Krypton toolkit (ComponentFactory.Krypton.Toolkit): each control is the WinForms
// control it is drawn after, with the properties the designer code sets; palettes are not drawn.
using System;
using System.ComponentModel;
using System.Windows.Forms;

namespace ComponentFactory.Krypton.Toolkit
{
    public enum PaletteModeManager { ProfessionalSystem, ProfessionalOffice2003, Office2007Blue, Office2007Silver, Office2007Black, Office2010Blue, Office2010Silver, Office2010Black, SparkleBlue, Custom }

    public enum InputControlStyle { Standalone, Ribbon, Custom1 }

    public class KryptonForm : Form { }

    /// <summary>Holds the palette chosen for the program's Krypton controls.</summary>
    public class KryptonManager : Component
    {
        public KryptonManager(IContainer container) { if (container != null) container.Add(this); }

        public PaletteModeManager GlobalPaletteMode { get; set; }
    }

    /// <summary>The text values of a button or label; Text is the owner's Text.</summary>
    public class ContentValues
    {
        readonly Control owner;

        internal ContentValues(Control owner) { this.owner = owner; }

        public string Text
        {
            get { return owner.Text; }
            set { owner.Text = value; }
        }
    }

    public class KryptonPanel : Panel, ISupportInitialize
    {
        public void BeginInit() { }
        public void EndInit() { }
    }

    public class KryptonButton : Button
    {
        public KryptonButton() { Values = new ContentValues(this); }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public ContentValues Values { get; private set; }
    }

    public class KryptonLabel : Label
    {
        public KryptonLabel()
        {
            AutoSize = true;
            Values = new ContentValues(this);
        }

        [DesignerSerializationVisibility(DesignerSerializationVisibility.Content)]
        public ContentValues Values { get; private set; }
    }

    public class KryptonTextBox : TextBox { }

    public class KryptonComboBox : ComboBox, ISupportInitialize
    {
        public InputControlStyle InputControlStyle { get; set; }
        public void BeginInit() { }
        public void EndInit() { }
    }

    public class KryptonNumericUpDown : NumericUpDown { }
}
