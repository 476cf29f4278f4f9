/*
 * Checks that the WinForms control adapters pass values both ways: a change made on the control
 * and a value set through SetValue each raise ContentChanged with the new value.
 */
using System.Collections.Generic;
using System.Windows.Forms;
using GrapeCity.ActiveReports.Viewer.Win.Controls;
using Xunit;

public class ControlAdapterTests
{
    [Fact]
    public void CheckBoxAdapterPassesValuesBothWays()
    {
        using (var box = new CheckBox())
        using (var adapter = new CheckBoxAdapter(box))
        {
            var reported = new List<bool>();
            // The list records each reported value in order, so the assert also checks that
            // exactly two events were raised.
            adapter.ContentChanged += reported.Add;

            box.Checked = true;
            // SetValue updates the control and also reports the value, which is why false follows
            // true in the list.
            adapter.SetValue(false);

            Assert.False(box.Checked);
            Assert.Equal(new[] { true, false }, reported);
        }
    }

    [Fact]
    public void ListBoxAdapterMapsNoSelectionToNull()
    {
        using (var list = new ListBox { Items = { "a", "b" } })
        using (var adapter = new ListBoxAdapter(list))
        {
            var reported = new List<int?>();
            adapter.ContentChanged += reported.Add;

            adapter.SetValue(1);
            // Null must clear the selection to index -1 and be reported as null, not as -1.
            adapter.SetValue(null);

            Assert.Equal(-1, list.SelectedIndex);
            Assert.Equal(new int?[] { 1, null }, reported);
        }
    }
}
