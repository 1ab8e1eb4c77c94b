/*
 * Shows a full-screen list of values as checkbox items and reports the picked value through static
 * fields. The constructor resets those fields and builds the controls. It then adds one item per
 * value, marking the one that matches the current selection, and appends a trailing header item.
 * Select copies a checked item's text into SelectedValue and closes. Cancel just closes. Both go
 * through CloseDialog, which empties ListItems, so SelectedValue is what remains for the caller to
 * read.
 */
using ValtaTia.ManilaDotNetSDK;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

    public sealed class CategoryPickerForm2 : Form
    {
        /// <summary>
        /// These fields are static, so only one picker's items and result are held at a time. Each
        /// new instance resets both in its constructor.
        /// </summary>
        public static List<ExclusiveCheckBoxItem> ListItems;
        public static string SelectedValue;


        private int itemIndex;


        private IContainer components;
        private MainMenu mainMenu;
        private KListControl listControl;
        private ManilaHeader header;
        private MenuItem menuSelect;
        private MenuItem menuCancel;

        public CategoryPickerForm2(string title, string selected, IEnumerable<string> values)
        {
            CategoryPickerForm2.ListItems = new List<ExclusiveCheckBoxItem>();
            CategoryPickerForm2.SelectedValue = selected;

            this.InitializeComponent();

			header.Text = title;

            UiTranslator.TranslateForm(this);

            foreach (string value in values) { this.AddListItem(value); }

            ListItemFactory.AddHeaderItem(string.Empty, listControl, this.itemIndex);
        }


        private void AddListItem(string value)
        {
            ExclusiveCheckBoxItem item = new ExclusiveCheckBoxItem();

            // Indexes are handed out by post-increment. For example, three values get 0, 1 and 2,
            // and the trailing header item then goes at 3.
            item.YIndex = this.itemIndex++;
            listControl.AddItem(item);

            item.ShowSeparator = true;
			item.SeparatorColor = Color.White;

            item.Checked = value == CategoryPickerForm2.SelectedValue;
            item.MainText = value;
            item.SecondaryText = string.Empty;
            CategoryPickerForm2.ListItems.Add(item);
        }


        private void OnSelectClick(object sender, System.EventArgs e)
        {
			// The loop does not stop at the first match, so if several items are checked the last
			// one in list order wins. If none is checked, SelectedValue keeps the value passed to
			// the constructor.
			foreach (ExclusiveCheckBoxItem item in CategoryPickerForm2.ListItems) { if (item.Checked) { CategoryPickerForm2.SelectedValue = item.MainText; } }

            this.CloseDialog();
        }

        private void OnCancelClick(object sender, System.EventArgs e) { this.CloseDialog(); }

        public void CloseDialog()
        {
            listControl.Dispose();
            CategoryPickerForm2.ListItems.Clear();
            System.GC.Collect();
			base.Close();
        }


        protected override void Dispose(bool disposing)
        {
            if (disposing && (this.components != null)) { this.components.Dispose(); }

            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            this.mainMenu = new MainMenu();
            this.menuSelect = new MenuItem();
            this.menuCancel = new MenuItem();
            this.listControl = new KListControl();
            this.header = new ManilaHeader();

            base.SuspendLayout();

            this.mainMenu.MenuItems.Add(this.menuSelect);
            this.mainMenu.MenuItems.Add(this.menuCancel);

			this.menuSelect.Text = StringTable.GetString(843170568);
            this.menuSelect.Click += new EventHandler(this.OnSelectClick);

			this.menuCancel.Text = StringTable.GetString(843170561);
            this.menuCancel.Click += new EventHandler(this.OnCancelClick);

            this.listControl.Dock = DockStyle.Fill;
			this.listControl.Location = new Point(0, 85);
			this.listControl.Name = StringTable.GetString(843170620);
			this.listControl.Size = new Size(480, 503);
            this.listControl.TabIndex = 2;

            this.header.Dock = DockStyle.Top;
			this.header.Location = new Point(0, 0);
			this.header.Name = StringTable.GetString(843170627);
            this.header.Size = new Size(480, 85);

            base.AutoScaleDimensions = new SizeF(192f, 192f);
            base.AutoScaleMode = AutoScaleMode.Dpi;
            this.AutoScroll = true;

            base.ClientSize = new Size(480, 588);
            base.ControlBox = false;
            base.Controls.Add(this.listControl);
            base.Controls.Add(this.header);

			base.Location = new Point(0, 0);
            base.Menu = this.mainMenu;

			base.Name = StringTable.GetString(843174687);
            this.Text = StringTable.GetString(843174687);

			base.WindowState = FormWindowState.Maximized;
			base.ResumeLayout(false);
        }
    }
