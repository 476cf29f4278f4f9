/*
 * Links a ListBox to a nullable-int adapter. The value is the selected index, and null means that
 * nothing is selected.
 */
using System;
using System.Windows.Forms;

namespace GrapeCity.ActiveReports.Viewer.Win.Controls
{
	internal sealed class ListBoxAdapter : ControlAdapter<int?>
	{
		private readonly ListBox _listBox;

		public ListBoxAdapter(ListBox listBox)
		{
			if (listBox == null)
				throw new ArgumentNullException(nameof(listBox));
			_listBox = listBox;
			_listBox.SelectedIndexChanged += OnSelectedIndexChanged;
		}

		private void OnSelectedIndexChanged(object sender, EventArgs e)
		{
			var index = _listBox.SelectedIndex;
			// A SelectedIndex of -1 means no selection, so it is reported as null rather than -1.
			OnContentChanged(index == -1 ? (int?)null : index);
		}

		protected override void SetValueImpl(int? value)
		{
			// Null maps back to -1, which clears the selection. For example, null sets
			// SelectedIndex to -1, while 2 selects the third item.
			int index = value ?? -1;
			if (index != _listBox.SelectedIndex)
				_listBox.SelectedIndex = index;
		}

		public override void Dispose()
		{
			_listBox.SelectedIndexChanged -= OnSelectedIndexChanged;
		}
	}
}
