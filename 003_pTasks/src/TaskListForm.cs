/*
 * Lists tasks as checkable items so the user can pick several and then either delete them or set
 * one category on all of them, depending on Mode. Mode must be set before the form loads, because
 * OnFormLoad uses it for the header text. OnFormLoad then rebuilds the list from the session's
 * tasks, either flat or under section headers by Outlook category or by importance. The Select
 * handler collects the checked tasks into selectedTasks, runs the action for Mode and closes the
 * form. Both actions ask for confirmation first.
 */
using ValtaTia.ManilaDotNetSDK;
using Microsoft.WindowsMobile.PocketOutlook;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

    public sealed partial class TaskListForm : Form
    {
        private IContainer components;
        private MainMenu mainMenu;
        private MenuItem menuSelect;
        private MenuItem menuCancel;
        private KListControl listControl;
        private ManilaHeader header;


        public SelectionAction Mode;
        private int itemIndex;
        /// <summary>
        /// Counts only the tasks actually added, after hidden ones are filtered out. A count of
        /// zero makes the trailing item show the empty-list text.
        /// </summary>
        private int taskCount;
        private List<Task> selectedTasks;
        


        public TaskListForm()
        {
            this.InitializeComponent();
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
            this.menuSelect.Click += delegate(object sender, System.EventArgs e) {
                this.selectedTasks = new List<Task>();

                for (int i = 0; i < this.listControl.Count; i++)
                {
                    KListControl.IKListItem item = this.listControl[i];
                    if ((item is TaskListItem) && ((TaskListItem)item).Checked) { this.selectedTasks.Add(((TaskListItem)item).SourceTask); }
                }

				if (this.selectedTasks.Count == 0) { MessageBoxes.ShowMessageBox(StringTable.GetString(843173415), StringTable.GetString(843173435), pTasks.State.GuiText.ErrorCaption); }
				else
				{
					switch (Mode)
					{
						case SelectionAction.DeleteTasks: this.DeleteSelectedTasks(); break;
						case SelectionAction.ChangeCategories: this.ChangeSelectedCategories(); break;
					}
				}

                this.CloseForm();
			};

			this.menuCancel.Text = StringTable.GetString(843170561);
            this.menuCancel.Click += delegate(object sender, System.EventArgs e) { this.CloseForm(); };

            this.listControl.Dock = DockStyle.Fill;
			this.listControl.Location = new Point(0, 48);
			this.listControl.Name = StringTable.GetString(843171790);
            this.listControl.Size = new Size(480, 488);
            this.listControl.TabIndex = 1;

            this.header.Dock = DockStyle.Top;
			this.header.Location = new Point(0, 0);
			this.header.Name = StringTable.GetString(843170627);
            this.header.Size = new Size(480, 48);

			base.AutoScaleDimensions = new SizeF(192f, 192f);
            base.AutoScaleMode = AutoScaleMode.Dpi;
			this.AutoScroll = true;
            base.ClientSize = new Size(480, 536);
            this.Controls.Add(this.listControl);
            this.Controls.Add(this.header);
			base.Location = new Point(0, 52);
            base.Menu = this.mainMenu;
			base.Name = StringTable.GetString(843173401);
            base.Load += new System.EventHandler(this.OnFormLoad);
            base.ResumeLayout(false);
        }


        private void AddTask(Task task)
        {
            this.taskCount++;
            TaskListItem item = ListItemFactory.AddTaskItem(task, this.listControl, this.itemIndex++, true);
            item.CanToggleComplete = true;
        }

        /// <summary>
        /// Takes an untyped enumerable so it accepts both the session's whole task collection and
        /// one group's list. Hidden tasks are dropped before sorting, so they never reach the list
        /// or taskCount.
        /// </summary>
        private void AddTasks(object tasks)
        {
            List<Task> visible = new List<Task>();
			foreach (Task task in (System.Collections.IEnumerable)tasks)
            {
				if (TaskQueries.IsHidden(task, true)) { continue; }
				visible.Add(task);
            }

			foreach(Task task in TaskQueries.SortTasks(visible)) { this.AddTask(task); }
        }

        private void OnFormLoad(object sender, System.EventArgs e)
        {
            switch (this.Mode)
            {
                case SelectionAction.DeleteTasks: this.header.Text = StringTable.GetString(843170040); break;
				case SelectionAction.ChangeCategories: this.header.Text = StringTable.GetString(843171595); break;
            }

            this.listControl.Clear();
            this.listControl.BackColor = Color.LightGray;
            // Indexes restart at 0 for the rebuilt list, so the first header or task sits at the
            // top.
            this.itemIndex = this.taskCount = 0;

            if (pTasks.State.Settings.CategoriesNone) { this.AddTasks(pTasks.State.Session.Tasks.Items); }
            else
            {
                Dictionary<string, List<Task>> groups;
				List<string> keys = new List<string>();
                if (pTasks.State.Settings.CategoriesOutlook)
                {
                    groups = TaskQueries.GroupByCategory(true);
                    keys = new List<string>(groups.Keys);
                    // Category keys are sorted. An empty key, if present, sorts first and is shown
                    // under the uncategorised header.
                    keys.Sort();
                }
                else
                {
                    groups = TaskQueries.GroupByImportance();
					// Importance groups follow this fixed order rather than a sort, and a level
					// with no tasks gets no header.
					if (groups.ContainsKey(StringTable.GetString(843171490))) { keys.Add(StringTable.GetString(843171490)); }
					if (groups.ContainsKey(StringTable.GetString(843171509))) { keys.Add(StringTable.GetString(843171509)); }
					if (groups.ContainsKey(StringTable.GetString(843171530))) { keys.Add(StringTable.GetString(843171530)); }
                }

				foreach (string key in keys)
                {
                    this.AddCategoryHeader(key);
                    this.AddTasks(groups[key]);
                }
            }

            ListItemFactory.AddHeaderItem(this.taskCount == 0 ? pTasks.State.GuiText.EmptyListText : string.Empty, this.listControl, this.itemIndex);
        }

        private void AddCategoryHeader(string category)
        {
            // Only importance keys are translated. Category names come from the tasks and are
            // shown as they are.
            if (category == string.Empty) { category = pTasks.State.GuiText.UncategorisedText; }
			else if (pTasks.State.Settings.CategoriesImportance) { category = UiTranslator.Translate(category); }

            SectionHeaderItem item = new SectionHeaderItem();

            item.YIndex = this.itemIndex++;
            item.MainText = category;

            item.InitializeStyle();
            this.listControl.AddItem(item);
        }

        private void CloseForm()
        {
			this.listControl.Dispose();
			System.GC.Collect();
			this.Close();
        }

		private void DeleteSelectedTasks()
		{
			ManilaMessageBoxHelper.Result result = MessageBoxes.ShowMessageBox(StringTable.GetString(843170040), StringTable.GetString(843173463), pTasks.State.GuiText.YesButtonText, pTasks.State.GuiText.NoButtonText);
            // Button1 is the Yes button, because the Yes text is passed first. Any other result
            // deletes nothing.
            if (result == ManilaMessageBoxHelper.Result.Button1) { foreach (Task task in this.selectedTasks) { task.Delete(); } }
        }

        private void ChangeSelectedCategories()
        {
			ManilaMessageBoxHelper.Result result = MessageBoxes.ShowMessageBox(StringTable.GetString(843171595), StringTable.GetString(843173463), pTasks.State.GuiText.YesButtonText, pTasks.State.GuiText.NoButtonText);
            if (result == ManilaMessageBoxHelper.Result.Button1)
            {
                System.Windows.Forms.Application.DoEvents();
				CategoryPickerForm3 picker = new CategoryPickerForm3(string.Empty);
				picker.ShowDialog();
				string category = CategoryPickerForm3.SelectedCategory;
				picker.Dispose();
                System.Windows.Forms.Application.DoEvents();

				// If the picker reports that no category was chosen, an error is shown and the
				// selected tasks keep their categories.
				if (!picker.categoryChosen)
				{
					MessageBoxes.ShowMessageBox(StringTable.GetString(843173519), StringTable.GetString(843173533), pTasks.State.GuiText.ErrorCaption);
					return;
				}

				foreach (Task task in this.selectedTasks)
                {
                    // Replaces the whole Categories value with the single chosen category, and
                    // Update then commits each task.
                    task.Categories = category;
                    task.Update();
                }
            }
        }
    }
