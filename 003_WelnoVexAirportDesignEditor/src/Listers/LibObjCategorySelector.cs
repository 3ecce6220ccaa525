/*
 * Shows a small fixed window listing each distinct category found among the values of
 * G.SyritiaObjectDictionary. Picking an entry, or typing a name and pressing Enter, stores it in
 * G.SelectedCategory and closes the window. Cancel closes it and leaves the empty string set by
 * the constructor, so a caller can read an empty G.SelectedCategory as no choice.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using WelnoVex.AirportDesignEditor.Helpers;
using WelnoVex.Flightsim.Scenery;

namespace WelnoVex.AirportDesignEditor.Listers
    {
    public class LibObjCategorySelector : Form
        {
        private ListBox categoryList;
        private Button cancelButton;
        private TextBox newCategory;
        private IContainer components = null;

        public LibObjCategorySelector()
            {
            InitializeComponent();
            G.SelectedCategory = string.Empty;
            LoadCategories();

            }

        private void OnCancelButton_Click(object sender, EventArgs e)
            {
            Close();
            }

        private void listBox1_SelectedIndexChanged(object sender, EventArgs e)
            {
            G.SelectedCategory = categoryList.SelectedItem.ToString();
            Close();
            }

        private void LoadCategories()
            {
            foreach(var obj in G.SyritiaObjectDictionary)
                {
                // The Contains check adds each category once, however many objects share it.
                if (!categoryList.Items.Contains(obj.Value.Category)) {
                    categoryList.Items.Add(obj.Value.Category);
                    }
                }

            // Setting Sorted after the adds sorts the entries already loaded, and index -1 starts
            // with nothing selected.
            categoryList.Sorted = true;
            categoryList.SelectedIndex = -1;
            }

        private void newCategory_KeyDown(object sender, KeyEventArgs e)
            {
            if((e.KeyCode == Keys.Return) && (newCategory.Text != string.Empty))
                {
                G.SelectedCategory = newCategory.Text;
                Close();
                }
            }

        protected override void Dispose(bool disposing)
            {
            if (disposing && (components != null))
                {
                components.Dispose();
                }
            base.Dispose(disposing);
            }

        private void InitializeComponent()
            {
            this.categoryList = new ListBox();
            this.cancelButton = new Button();
            this.newCategory = new TextBox();
            this.SuspendLayout();
            // 
            // categoryList
            // 
            this.categoryList.FormattingEnabled = true;
            this.categoryList.Location = new Point(1, 1);
            this.categoryList.Name = "categoryList";
            this.categoryList.Size = new Size(187, 134);
            this.categoryList.TabIndex = 0;
            this.categoryList.SelectedIndexChanged += new EventHandler(this.listBox1_SelectedIndexChanged);
            // 
            // cancelButton
            // 
            this.cancelButton.Location = new Point(134, 138);
            this.cancelButton.Name = "cancelButton";
            this.cancelButton.Size = new Size(50, 23);
            this.cancelButton.TabIndex = 1;
            this.cancelButton.Text = "Cancel";
            this.cancelButton.UseVisualStyleBackColor = true;
            this.cancelButton.Click += new EventHandler(this.OnCancelButton_Click);
            // 
            // newCategory
            // 
            this.newCategory.Location = new Point(4, 140);
            this.newCategory.Name = "newCategory";
            this.newCategory.Size = new Size(124, 20);
            this.newCategory.TabIndex = 2;
            this.newCategory.KeyDown += new KeyEventHandler(this.newCategory_KeyDown);
            // 
            // LibObjCategorySelector
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.ClientSize = new Size(189, 164);
            this.ControlBox = false;
            this.Controls.Add(this.newCategory);
            this.Controls.Add(this.cancelButton);
            this.Controls.Add(this.categoryList);
            this.FormBorderStyle = FormBorderStyle.FixedToolWindow;
            this.Name = "LibObjCategorySelector";
            this.StartPosition = FormStartPosition.Manual;
            this.ResumeLayout(false);
            this.PerformLayout();
            }
        }
    }
