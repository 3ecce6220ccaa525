/*
 * Shows the command records as a reference dialog with three views that share one ListView:
 * commands grouped by key name, commands grouped by menu name, and commands whose action text
 * contains a search string. The constructor builds the controls and then fills the key and menu
 * combo boxes with distinct primary names. Choosing an entry in either combo, or pressing Enter in
 * the search box, clears the other inputs, rebuilds the ListView columns for that view and lists
 * the matching records, skipping private ones.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

namespace WelnoVex.AirportDesignEditor.Helpers
{
    public class CommandsHelp : System.Windows.Forms.Form
    {
        private ComboBox KeyList;
        private ComboBox menuList;
        private TextBox searchText;
        private Label keysLabel;
        private Label menusLabel;
        private Label findLabel;
        private ListView selectedCommands;
        private Button closeButton;
        private ImageList typeImageList;
        /// <summary>
        /// Distinct primary names of key and menu records, collected once in LoadCommands in
        /// first-seen order before the combo boxes sort them.
        /// </summary>
        private readonly List<string> keys = new List<string>();
        private readonly List<string> menus = new List<string>();
        private List<string> buttons = new List<string>();

        private System.ComponentModel.IContainer components = null;

        #region Constructors

        public CommandsHelp()
            : base()
        {
            InitializeComponent();
            LoadCommands();
        }

        #endregion

        #region Methods

        private void LoadCommands()
        {
            foreach (CommandRecord commandRecord in G.CommandRecords)
            {
                switch (commandRecord.CommandType)
                {
                    case CommandType.Key:
                        // A linear Contains check keeps each primary name once, so ten records
                        // sharing a key name add a single combo entry.
                        if (!keys.Contains(commandRecord.Primary))
                        {
                            keys.Add(commandRecord.Primary);
                        }
                        break;
                    case CommandType.Menu:
                        if (!menus.Contains(commandRecord.Primary))
                        {
                            menus.Add(commandRecord.Primary);
                        }
                        break;
                    case CommandType.Button:
                        break;
                }
            }
            // The combo boxes are filled after the loop; setting Sorted afterwards sorts the added
            // items, and index -1 leaves nothing selected so the ListView starts empty.
            KeyList.Items.AddRange(keys.ToArray());
            KeyList.Sorted = true;
            KeyList.SelectedIndex = -1;
            menuList.Items.AddRange(menus.ToArray());
            menuList.Sorted = true;
            menuList.SelectedIndex = -1;
        }

        private void OnKeyListSelectedIndexChanged(object sender, EventArgs e)
        {
            // Each view clears the other combo by setting its index to -1, which raises this event
            // again; returning here stops that reset from wiping the view just built.
            if (KeyList.SelectedIndex == -1)
            {
                return;
            }
            menuList.SelectedIndex = -1;
            searchText.Text = string.Empty;
            selectedCommands.Items.Clear();
            selectedCommands.Columns.Clear();
            // Columns are rebuilt on every selection because the menu and search views use
            // different headings and widths over the same ListView.
            selectedCommands.Columns.Add("Mod",75,HorizontalAlignment.Left);
            selectedCommands.Columns.Add("Action",350,HorizontalAlignment.Left);
            selectedCommands.Columns.Add("ProKey",75,HorizontalAlignment.Center);
            foreach (CommandRecord commandRecord in G.CommandRecords)
            {
                // Only records whose primary name equals the chosen key and that are not private
                // are listed, with the qualifier in the first column.
                if (commandRecord.Primary == (string)KeyList.SelectedItem && !commandRecord.IsPrivateCommand)
                {
                    ListViewItem lvi = new ListViewItem { Text = commandRecord.Qualifier };
                    // Image index 2 in typeImageList marks key rows, the same index the search
                    // view uses for key records.
                    lvi.ImageIndex = 2;
                    lvi.SubItems.Add(commandRecord.Action);
                    lvi.SubItems.Add(commandRecord.RequiresProKey ? "Yes" : string.Empty);
                    selectedCommands.Items.Add(lvi);
                }
            }
        }

        private void OnMenuListSelectedIndexChanged(object sender, System.EventArgs e)
        {
            if (menuList.SelectedIndex == -1)
            {
                return;
            }
            KeyList.SelectedIndex = -1;
            searchText.Text = string.Empty;
            selectedCommands.Items.Clear();
            selectedCommands.Columns.Clear();
            selectedCommands.Columns.Add("Sub Menu",150,HorizontalAlignment.Left);
            selectedCommands.Columns.Add("Action",300,HorizontalAlignment.Left);
            selectedCommands.Columns.Add("ProKey",75,HorizontalAlignment.Center);
            foreach (CommandRecord commandRecord in G.CommandRecords)
            {
                if (commandRecord.Primary == (string)menuList.SelectedItem && !commandRecord.IsPrivateCommand)
                {
                    ListViewItem lvi = new ListViewItem { Text = commandRecord.Qualifier };
                    // Image index 1 marks menu rows, as in the search view.
                    lvi.ImageIndex = 1;
                    lvi.SubItems.Add(commandRecord.Action);
                    lvi.SubItems.Add(commandRecord.RequiresProKey ? "Yes" : string.Empty);
                    selectedCommands.Items.Add(lvi);
                }
            }
        }

        private void OnSearchTextKeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            // KeyData carries modifier flags, so only a bare Enter starts the search; Shift+Enter
            // does not.
            if (e.KeyData == Keys.Return)
            {
                SearchForAction();
            }
        }

        private void SearchForAction()
        {
            selectedCommands.Items.Clear();
            selectedCommands.Columns.Clear();
            selectedCommands.Columns.Add("Main",100,HorizontalAlignment.Left);
            selectedCommands.Columns.Add("Mod or Sub",100,HorizontalAlignment.Left);
            selectedCommands.Columns.Add("Action",300,HorizontalAlignment.Left);
            selectedCommands.Columns.Add("ProKey",75,HorizontalAlignment.Center);
            // Both combos are cleared so no stale selection suggests a grouped view; their
            // handlers return at once on -1.
            KeyList.SelectedIndex = -1;
            menuList.SelectedIndex = -1;
            foreach (CommandRecord commandRecord in G.CommandRecords)
            {
                // The match is a case-insensitive substring test on the action: typing "zoom"
                // matches an action "Zoom In", and an empty search box matches every non-private
                // record.
                if (!commandRecord.Action.ToLower().Contains(searchText.Text.ToLower())||commandRecord.IsPrivateCommand)
                {
                    continue;
                }
                ListViewItem lvi = new ListViewItem { Text = commandRecord.Primary };
                // Button records are still listed but keep the default image index, so their rows
                // show no icon.
                switch (commandRecord.CommandType)
                {
                    case CommandType.Button:
                        break;
                    case CommandType.Key:
                        lvi.ImageIndex = 2;
                        break;
                    case CommandType.Menu:
                        lvi.ImageIndex = 1;
                        break;
                }
                lvi.SubItems.Add(commandRecord.Qualifier);
                lvi.SubItems.Add(commandRecord.Action);
                lvi.SubItems.Add(commandRecord.RequiresProKey ? "Yes" : string.Empty);
                selectedCommands.Items.Add(lvi);
            }
        }

        private void OnCloseButtonClick(object sender, EventArgs e)
        {
            this.Close();
        }

        #endregion

        /// <summary>
        /// Disposing components also frees typeImageList, which was created inside that container.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing && components != null)
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Form generated code

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CommandsHelp));
            this.KeyList = new System.Windows.Forms.ComboBox();
            this.menuList = new System.Windows.Forms.ComboBox();
            this.searchText = new System.Windows.Forms.TextBox();
            this.keysLabel = new System.Windows.Forms.Label();
            this.menusLabel = new System.Windows.Forms.Label();
            this.findLabel = new System.Windows.Forms.Label();
            this.selectedCommands = new System.Windows.Forms.ListView();
            this.typeImageList = new System.Windows.Forms.ImageList(this.components);
            this.closeButton = new System.Windows.Forms.Button();
            this.SuspendLayout();
            // 
            // KeyList
            // 
            this.KeyList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.KeyList.FormattingEnabled = true;
            this.KeyList.Location = new System.Drawing.Point(30, 36);
            this.KeyList.Name = "KeyList";
            this.KeyList.Size = new System.Drawing.Size(96, 24);
            this.KeyList.TabIndex = 0;
            this.KeyList.SelectedIndexChanged += new System.EventHandler(this.OnKeyListSelectedIndexChanged);
            // 
            // menuList
            // 
            this.menuList.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.menuList.FormattingEnabled = true;
            this.menuList.Location = new System.Drawing.Point(162, 36);
            this.menuList.Name = "menuList";
            this.menuList.Size = new System.Drawing.Size(121, 24);
            this.menuList.TabIndex = 1;
            this.menuList.SelectedIndexChanged += new System.EventHandler(this.OnMenuListSelectedIndexChanged);
            // 
            // searchText
            // 
            this.searchText.Location = new System.Drawing.Point(309, 37);
            this.searchText.Name = "searchText";
            this.searchText.Size = new System.Drawing.Size(324, 22);
            this.searchText.TabIndex = 2;
            this.searchText.KeyDown += new System.Windows.Forms.KeyEventHandler(this.OnSearchTextKeyDown);
            // 
            // keysLabel
            // 
            this.keysLabel.AutoSize = true;
            this.keysLabel.Location = new System.Drawing.Point(27, 17);
            this.keysLabel.Name = "keysLabel";
            this.keysLabel.Size = new System.Drawing.Size(43, 17);
            this.keysLabel.TabIndex = 5;
            this.keysLabel.Text = "Keys:";
            // 
            // menusLabel
            // 
            this.menusLabel.AutoSize = true;
            this.menusLabel.Location = new System.Drawing.Point(164, 17);
            this.menusLabel.Name = "menusLabel";
            this.menusLabel.Size = new System.Drawing.Size(54, 17);
            this.menusLabel.TabIndex = 6;
            this.menusLabel.Text = "Menus:";
            // 
            // findLabel
            // 
            this.findLabel.AutoSize = true;
            this.findLabel.Location = new System.Drawing.Point(306, 17);
            this.findLabel.Name = "findLabel";
            this.findLabel.Size = new System.Drawing.Size(39, 17);
            this.findLabel.TabIndex = 7;
            this.findLabel.Text = "Find:";
            // 
            // selectedCommands
            // 
            this.selectedCommands.FullRowSelect = true;
            this.selectedCommands.Location = new System.Drawing.Point(30, 76);
            this.selectedCommands.Name = "selectedCommands";
            this.selectedCommands.Size = new System.Drawing.Size(603, 205);
            this.selectedCommands.SmallImageList = this.typeImageList;
            this.selectedCommands.TabIndex = 8;
            this.selectedCommands.UseCompatibleStateImageBehavior = false;
            this.selectedCommands.View = System.Windows.Forms.View.Details;
            // 
            // typeImageList
            // 
            this.typeImageList.ImageStream = ((System.Windows.Forms.ImageListStreamer)(resources.GetObject("typeImageList.ImageStream")));
            this.typeImageList.TransparentColor = System.Drawing.Color.Transparent;
            this.typeImageList.Images.SetKeyName(0, "architect.exe_903.ico");
            this.typeImageList.Images.SetKeyName(1, "IcoDBD.ico");
            this.typeImageList.Images.SetKeyName(2, "input.dll_202.ico");
            // 
            // closeButton
            // 
            this.closeButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.closeButton.Location = new System.Drawing.Point(555, 294);
            this.closeButton.Name = "closeButton";
            this.closeButton.Size = new System.Drawing.Size(75, 25);
            this.closeButton.TabIndex = 9;
            this.closeButton.Text = "Close";
            this.closeButton.UseVisualStyleBackColor = true;
            this.closeButton.Click += new System.EventHandler(this.OnCloseButtonClick);
            // 
            // CommandsHelp
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 16F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.closeButton;
            this.ClientSize = new System.Drawing.Size(645, 336);
            this.Controls.Add(this.closeButton);
            this.Controls.Add(this.selectedCommands);
            this.Controls.Add(this.findLabel);
            this.Controls.Add(this.menusLabel);
            this.Controls.Add(this.keysLabel);
            this.Controls.Add(this.searchText);
            this.Controls.Add(this.menuList);
            this.Controls.Add(this.KeyList);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.KeyPreview = true;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "CommandsHelp";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent;
            this.Text = "Commands Help";
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
    }
}
