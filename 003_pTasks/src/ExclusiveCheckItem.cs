/*
 * A checkbox list item that makes its group mutually exclusive. Checking it unchecks every other
 * item in GroupItems, and any tap clears the linked text box.
 */
using ValtaTia.ManilaDotNetSDK;
using System.Collections.Generic;

    public sealed class ExclusiveCheckItem : ManilaPanelCheckBoxItem, KListControl.IKListItem
    {
        public ManilaNewTextBox LinkedTextBox;
		public List<ExclusiveCheckItem> GroupItems;


		public ExclusiveCheckItem() { }


		public void OnMouseUp(int x, int y, bool value)
		{
			base.OnMouseUp(x, y, value);

			foreach (ExclusiveCheckItem item in this.GroupItems)
			{
				// base.Checked holds this item's state after the base handler ran, so unchecking
				// an item leaves the others unchanged.
				if (item != this && base.Checked) { item.Checked = false; }
			}

			if (this.LinkedTextBox != null) { this.LinkedTextBox.Text = string.Empty; }
		}

    }
