/*
 * Links a RadioButton to a bool adapter and reports its checked state on every change.
 */
using System;
using System.Windows.Forms;

namespace GrapeCity.ActiveReports.Viewer.Win.Controls
{
	internal sealed class RadioButtonAdapter : ControlAdapter<bool>
	{
		private readonly RadioButton _button;

		public RadioButtonAdapter(RadioButton button)
		{
			if (button == null)
				throw new ArgumentNullException(nameof(button));
			_button = button;
			_button.CheckedChanged += OnCheckedChanged;
		}

		protected override void SetValueImpl(bool value)
		{
			// The state is written only when it differs from what the button already shows.
			if (_button.Checked != value)
				_button.Checked = value;
		}

		public override void Dispose()
		{
			_button.CheckedChanged -= OnCheckedChanged;
		}

		private void OnCheckedChanged(object sender, EventArgs e)
		{
			// Both checking and unchecking are reported, unlike RadioAdapter, so a button losing
			// its check also produces a change.
			OnContentChanged(_button.Checked);
		}
	}
}
