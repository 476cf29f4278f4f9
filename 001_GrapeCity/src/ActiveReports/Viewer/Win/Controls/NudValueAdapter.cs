/*
 * Links a NumericUpDown to a decimal adapter, forwarding value changes and writing incoming values
 * back.
 */
using System;
using System.Windows.Forms;

namespace GrapeCity.ActiveReports.Viewer.Win.Controls
{
	internal class NudValueAdapter : ControlAdapter<decimal>
	{
		private readonly NumericUpDown _cb;

		public NudValueAdapter(NumericUpDown cb)
		{
			_cb = cb;
			_cb.ValueChanged += ValueChanged;
		}

		private void ValueChanged(object sender, EventArgs e)
		{
			OnContentChanged(_cb.Value);
		}

		protected override void SetValueImpl(decimal val)
		{
			// A value outside Minimum..Maximum makes the setter throw ArgumentOutOfRangeException.
			// The exception is swallowed, so the control keeps its current value; for example, 150
			// with a Maximum of 100 leaves it unchanged.
			try
			{
				if (val != _cb.Value)
					_cb.Value = val;
			}
			
			catch (ArgumentOutOfRangeException)
			{ }
		}

		public override void Dispose()
		{
			_cb.ValueChanged -= ValueChanged;
		}
	}
}
