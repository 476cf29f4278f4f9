/*
 * Ties a RadioButton to one object value that it stands for. Checking the button reports that
 * value, and an incoming value checks or unchecks the button.
 */
using System;
using System.Windows.Forms;

namespace GrapeCity.ActiveReports.Viewer.Win.Controls
{
	internal class RadioAdapter : ControlAdapter<object>
	{
		private readonly RadioButton _rb;
		private readonly object _checkedValue;

		public RadioAdapter(RadioButton rb, object checkedValue)
		{
			if (rb == null)
				throw new ArgumentNullException(nameof(rb));

			_rb = rb;
			_checkedValue = checkedValue;

			rb.CheckedChanged += CbOnCheckedChanged;

		}

		private void CbOnCheckedChanged(object sender, EventArgs args)
		{
			// Only the checked transition is reported, so when selection moves away from this
			// button, nothing is sent.
			if (_rb.Checked)
				OnContentChanged(_checkedValue);
		}

		protected override void SetValueImpl(object value)
		{

			// The button ends up checked exactly when the incoming value equals its own. For
			// example, with _checkedValue "A", the value "A" checks it, while "B" or null unchecks
			// it.
			var newValue = Equals(value, _checkedValue);
			if (_rb.Checked != newValue)
				_rb.Checked = newValue;
		}

		public override void Dispose()
		{
			_rb.CheckedChanged -= CbOnCheckedChanged;
		}
	}
}
