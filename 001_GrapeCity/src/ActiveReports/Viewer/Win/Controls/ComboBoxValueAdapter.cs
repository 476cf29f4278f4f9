/*
 * Links a ComboBox to a typed adapter: selection changes are reported as the selected item cast to
 * T, and incoming values become the selected item.
 */
using System;
using System.Windows.Forms;

namespace GrapeCity.ActiveReports.Viewer.Win.Controls
{
	internal class ComboBoxValueAdapter<T> : ControlAdapter<T>
	{
		private readonly ComboBox _cb;

		public ComboBoxValueAdapter(ComboBox cb)
		{
			_cb = cb;
			_cb.SelectedValueChanged += ValueChanged;
		}

		private void ValueChanged(object sender, EventArgs e)
		{
			// The items are expected to be of type T, because an unboxing cast of any other object
			// throws.
			OnContentChanged((T) _cb.SelectedItem);
		}

		protected override void SetValueImpl(T val)
		{
			// Because object.Equals handles null on either side, a null value against a null
			// selection makes no change.
			if(!Equals(val, _cb.SelectedItem))
				_cb.SelectedItem = val;
		}

		public override void Dispose()
		{
			_cb.SelectedValueChanged -= ValueChanged;
		}
	}
}
