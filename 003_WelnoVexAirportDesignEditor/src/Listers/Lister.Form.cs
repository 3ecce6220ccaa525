/*
 * Builds the Lister window's controls and wires their handlers, then restores its saved place and
 * size and loads the list type it was opened with. The constructor must call InitializeComponent
 * first, because every later step uses the controls it creates. The public events are what the
 * owning window subscribes to in order to follow selection, image, taxi, delete, approach and
 * list-type changes.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using BrightIdeasSoftware;
using WelnoVex.AirportDesignEditor.Enumerations;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.AirportDesignEditor.Shapes;
using WelnoVex.Flightsim.Scenery.SceneryObject.AirportRecord;

namespace WelnoVex.AirportDesignEditor.Listers {
    /// <summary>The Lister's state, controls and the events the main window handles.</summary>
    public partial class Lister {
        private const int CommentWidth = 200;

        /// <summary>Centres the map on a shape: shape, zoom factor, use zoom.</summary>
        public event Action<SYRITIAShapeBase, float, bool> ListSelectionChanged;
        public event Action<SYRITIAShapeBase> ImageVisibilityChanged;
        public event Action<SYRITIAShapeBase> ImageZOrderChanged;
        public event Action<TaxiNameCollection> TaxiDesignatorChanged;
        public event Action<SYRITIATaxiname> TaxinameChanged;
        public event Action ComChanged;
        public event Action ListIsDirty;
        public event Action<List<SYRITIAShapeBase>> DeleteObject;
        public event Action<Approach> OpenApproach;
        /// <summary>The list type being left and the one chosen.</summary>
        public event Action<ListType, ListType> ListTypeChanged;

        /// <summary>
        /// Starts as NotSet, which the selector never offers, since the constructor leaves that
        /// value out of its items.
        /// </summary>
        private ListType currentListType = ListType.NotSet;
        private ListStatus listStatus = ListStatus.None;
        private bool reOrdered;
        private bool multiEditAllowed = true;
        private bool multiDeleteAllowed = true;
        private List<SYRITIAShapeBase> syritiaSelectedItems = new List<SYRITIAShapeBase>();
        private TaxiParkingCollection parkingList = new TaxiParkingCollection();
        private string stateFile;
        /// <summary>
        /// Resolved once against the program's start folder; the constructor creates it if it is
        /// absent.
        /// </summary>
        private readonly string listFolder = Path.Combine(Application.StartupPath, "ListData");
        private OLVColumn lockStatusColumn, commentColumn, forceSkipCompileColumn, customHideColumn;

        private ComboBox listTypeSelector;
        private TextBox simpleFilter;
        private CheckBox centerOnObject, imageVisible;
        private NumericUpDown zoomFactor;
        private Label zoomLabel, listCount;
        private Button add, edit, delete, selectInDisplay, setDefaultDrawFlags, setOriginalParkingOrder, setRandomParkingOrder;
        private PictureBox sceneryObjectImage, taxiSignImage;
        private ListViewPrinter listViewPrinter1;
        private ImageList smallGpObjectImageList, smallStartImageList;

        /// <summary>Opens the Lister on a list type; the window keeps the place and size it was closed with.</summary>
        public Lister(ListType listType) {
            InitializeComponent();
            // Creating a folder that already exists does nothing, so each opening of the Lister
            // can call this.
            Directory.CreateDirectory(listFolder);
            CreateCommonColumns();
            ApplyPrinterFormat();
            // These values take effect because InitializeComponent set StartPosition to Manual.
            // With no saved values the window opens at 50,50 and is 900 by 600.
            Left = G.Settings.GetValue("WINDOW", "ListLeft", 50);
            Top = G.Settings.GetValue("WINDOW", "ListTop", 50);
            Width = G.Settings.GetValue("WINDOW", "ListWidth", 900);
            Height = G.Settings.GetValue("WINDOW", "ListHeight", 600);
            // The selector shows each list type's description in enum order, skipping SceneryBase
            // and NotSet.
            foreach (ListType lt in Enum.GetValues(typeof(ListType)))
                if (lt != ListType.SceneryBase && lt != ListType.NotSet) listTypeSelector.Items.Add(lt.GetDescription());
            LoadList(listType);
        }

        /// <summary>
        /// Buttons join the parent in call order, so the side panel lists them top to bottom in the
        /// order they are made.
        /// </summary>
        private Button NewButton(string text, EventHandler click, Control parent) {
            var button = new Button { Text = text, AutoSize = true };
            button.Click += click;
            parent.Controls.Add(button);
            return button;
        }

        /// <summary>
        /// Each colour gives one 16 by 16 image with a 10-pixel dot inset 3 pixels, at the colour's
        /// argument index; SaddleBrown is image 0 and Gold is image 1.
        /// </summary>
        private static ImageList NewImageList(params Color[] colors) {
            var list = new ImageList { ImageSize = new Size(16, 16) };
            foreach (var color in colors) {
                var bitmap = new Bitmap(16, 16);
                using (var g = Graphics.FromImage(bitmap)) g.FillEllipse(new SolidBrush(color), 3, 3, 10, 10);
                list.Images.Add(bitmap);
            }
            return list;
        }

        /// <summary>
        /// The list is added before the side and top panels because docking works from the
        /// last-added control, so the filled list takes only the space those panels leave.
        /// </summary>
        private void InitializeComponent() {
            components = new System.ComponentModel.Container();
            objectList1 = new ObjectListView { Dock = DockStyle.Fill, Name = "objectList1" };
            objectList1.SelectedIndexChanged += OnObjectListSelectedIndexChanged;
            objectList1.DoubleClick += OnObjectListDoubleClick;
            objectList1.Dropped += OnObjectList1Dropped;
            listViewPrinter1 = new ListViewPrinter { ListView = objectList1, DocumentName = "Lister" };
            smallGpObjectImageList = NewImageList(Color.SaddleBrown, Color.Gold);
            smallStartImageList = NewImageList(Color.Green, Color.Orange);

            var top = new FlowLayoutPanel { Dock = DockStyle.Top, AutoSize = true, WrapContents = true };
            listTypeSelector = new ComboBox { DropDownStyle = ComboBoxStyle.DropDownList, Width = 150 };
            listTypeSelector.SelectedIndexChanged += OnListTypeSelectorSelectedIndexChanged;
            top.Controls.Add(listTypeSelector);
            top.Controls.Add(new Label { Text = "Filter", AutoSize = true, Margin = new Padding(3, 7, 0, 0) });
            simpleFilter = new TextBox { Width = 150 };
            simpleFilter.TextChanged += OnSimpleFilterTextChanged;
            top.Controls.Add(simpleFilter);
            centerOnObject = new CheckBox { Text = "Centre on object", AutoSize = true };
            centerOnObject.CheckedChanged += OnCenterOnObectCheckedChanged;
            useZoom = new CheckBox { Text = "Use zoom", AutoSize = true };
            useZoom.CheckedChanged += OnUseZoomCheckedChanged;
            zoomLabel = new Label { Text = "Zoom", AutoSize = true, Margin = new Padding(3, 7, 0, 0) };
            zoomFactor = new NumericUpDown { Minimum = 1, Maximum = 1000, Width = 60 };
            imageVisible = new CheckBox { Text = "Image visible", AutoSize = true };
            imageVisible.CheckedChanged += OnImageVisibleCheckedChanged;
            listCount = new Label { AutoSize = true, Margin = new Padding(3, 7, 0, 0) };
            top.Controls.AddRange(new Control[] { centerOnObject, useZoom, zoomLabel, zoomFactor, imageVisible, listCount });

            var side = new FlowLayoutPanel { Dock = DockStyle.Right, FlowDirection = FlowDirection.TopDown, Width = 130, AutoScroll = true };
            add = NewButton("Add", OnAddButtonClick, side);
            edit = NewButton("Edit", OnEditClick, side);
            delete = NewButton("Delete", OnDeleteClick, side);
            selectInDisplay = NewButton("Select in Display", OnSelectInDisplayClick, side);
            setDefaultDrawFlags = NewButton("Set Draw Flags", OnSetDefaultDrawFlagsClick, side);
            setOriginalParkingOrder = NewButton("Original Order", OnSetOriginalParkingOrderClick, side);
            setRandomParkingOrder = NewButton("Random Order", OnSetRandomParkingClick, side);
            generateFPs = NewButton("Footprints", OnGenerateFPsClick, side);
            NewButton("Select All", OnSelectAllButtonClick, side);
            NewButton("Clear All", OnClearAllButtonClick, side);
            NewButton("Save Layout", OnSaveSetupButtomClick, side);
            NewButton("Reset Layout", OnResetLayoutToDefaultButtonClick, side);
            NewButton("Export", ExportClick, side);
            NewButton("Print", PrintClick, side);
            NewButton("Print Preview", PrintPreviewClick, side);
            NewButton("Close", OnCloseClick, side);
            taxiSignImage = new PictureBox { Size = new Size(120, 40) };
            sceneryObjectImage = new PictureBox { Size = new Size(120, 120) };
            side.Controls.AddRange(new Control[] { taxiSignImage, sceneryObjectImage });

            Controls.Add(objectList1);
            Controls.Add(side);
            Controls.Add(top);
            KeyPreview = true;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.Manual;
            FormClosing += OnListerFormClosing;
        }
    }
}
