/*
 * Drives the three picker forms through their public fields, direct taps on check boxes and
 * private menu handlers called by reflection, checking which rows start checked and what each form
 * hands back when accepted. Fresh.Start seeds the task store before each form is built, because
 * the pickers read their categories from State.Tasks in their constructors.
 */
using System.Collections.Generic;
using System.Linq;
using ValtaTia.ManilaDotNetSDK;
using pTasks;
using Xunit;

public class CategoryPickerTests
{
    /// <summary>
    /// Taps a row's check box where it is drawn before the row's first paint.
    /// </summary>
    static void TapBox(ManilaPanelCheckBoxItem row)
    {
        // The tap lands just inside the box's left edge: on a 480-wide VGA list x is 480 - 57 + 2
        // = 425, and on a 240-wide list x is 240 - 29 + 2 = 213. A down and then an up at the same
        // point make one tap.
        int x = row.Parent.Width - (Common.ScreenIsVGA ? 16 + 41 : 8 + 21) + 2;
        bool scroll = true;
        ((KListControl.IKListItem)row).OnMouseDown(x, 2, ref scroll);
        ((KListControl.IKListItem)row).OnMouseUp(x, 2, true);
    }

    [Fact]
    public void TheCategoryPickerReturnsTheTypedOrTheCheckedCategory()
    {
        // Task c has no category, so the picker shows only Home and Work, sorted, and the
        // preselected Work is row 1.
        Fresh.Start(Fresh.NewTask("a", "Home"), Fresh.NewTask("b", "Work"), Fresh.NewTask("c"));
        CategoryPickerForm3 picker = new CategoryPickerForm3("Work");
        Assert.Equal(new[] { "Home", "Work" }, picker.categoryItems.Select(i => i.MainText));
        Assert.True(picker.categoryItems[1].Checked);

        picker.searchBox.Text = "Garden";
        Assert.False(picker.categoryItems[1].Checked);
        // SelectedCategory is static, so each assertion reads the result of the most recent
        // accept.
        Private.Call(picker, "menuItem1_Click", null, null);
        Assert.Equal("Garden", CategoryPickerForm3.SelectedCategory);
        Assert.True(picker.categoryChosen);

        picker = new CategoryPickerForm3("Work");
        Private.Call(picker, "menuItem1_Click", null, null);
        Assert.Equal("Work", CategoryPickerForm3.SelectedCategory);

        // With no text and no row checked, accepting yields the empty category.
        picker = new CategoryPickerForm3("");
        Private.Call(picker, "menuItem1_Click", null, null);
        Assert.Equal("", CategoryPickerForm3.SelectedCategory);
    }

    [Fact]
    public void CheckingACategoryUnchecksTheOthersAndClearsTheTypedName()
    {
        Fresh.Start(Fresh.NewTask("a", "Home"), Fresh.NewTask("b", "Work"));
        CategoryPickerForm3 picker = new CategoryPickerForm3("Work");
        picker.searchBox.Text = "Gard";
        picker.categoryItems[1].Checked = true;

        TapBox(picker.categoryItems[0]);

        Assert.True(picker.categoryItems[0].Checked);
        Assert.False(picker.categoryItems[1].Checked);
        Assert.Equal("", picker.searchBox.Text);
    }

    [Fact]
    public void TheFilterPickerReturnsEveryCheckedCategory()
    {
        Fresh.Start(Fresh.NewTask("a", "Work"), Fresh.NewTask("b", "Home"), Fresh.NewTask("c"));
        CategoryPickerForm picker = new CategoryPickerForm(new List<string> { "Work", "" }, "Hidden");
        // Rows follow first-seen task order: Work, Home, then the empty category; the preselected
        // Work and the empty category start checked.
        Assert.Equal(new[] { true, false, true }, picker.checkBoxItems.Select(i => i.Checked));

        TapBox(picker.checkBoxItems.Single(i => i.MainText == "Home"));
        TapBox(picker.checkBoxItems.Single(i => i.MainText == "Work"));
        Private.Call(picker, "donemenuitem_Click", null, null);

        Assert.Equal(new[] { "", "Home" }, picker.selectedCategories);
    }

    [Fact]
    public void TheValuePickerKeepsExactlyOneValueChecked()
    {
        Fresh.Start();
        CategoryPickerForm2 picker = new CategoryPickerForm2("Pick", "B", new[] { "A", "B", "C" });
        List<ExclusiveCheckBoxItem> rows = new List<ExclusiveCheckBoxItem>(CategoryPickerForm2.ListItems);

        TapBox(rows[0]);
        Assert.Equal(new[] { true, false, false }, rows.Select(r => r.Checked));
        TapBox(rows[0]);
        Assert.True(rows[0].Checked);

        Private.Call(picker, "OnSelectClick", null, null);
        Assert.Equal("A", CategoryPickerForm2.SelectedValue);
    }
}
