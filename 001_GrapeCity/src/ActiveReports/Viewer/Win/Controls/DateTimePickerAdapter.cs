/*
 * Links a DateTimePicker to an object-valued adapter. It reports the picker's DateTime on each
 * change and maps null or non-DateTime input to a fixed substitute date.
 */
using System;
using System.Windows.Forms;

namespace GrapeCity.ActiveReports.Viewer.Win.Controls
{
	internal class DateTimePickerAdapter : ControlAdapter<object>
	{
		private readonly DateTimePicker _control;
		/// <summary>
		/// Shown in place of null; for example, passing either null or a string to SetValueImpl
		/// makes the picker display this date.
		/// </summary>
		private readonly DateTime _nullValueSubstiute;

		public DateTimePickerAdapter(DateTimePicker control, DateTime nullValue)
		{
			_control = control;
			_nullValueSubstiute = nullValue;
			_control.ValueChanged += ValueChangedHandler;
		}

		private void ValueChangedHandler(object sender, object e)
		{
			OnContentChanged(_control.Value);
		}

		protected override void SetValueImpl(Object value)
		{
			// Casting anything other than a boxed DateTime throws InvalidCastException, and the
			// catch turns that into the substitute date.
			try
			{
				_control.Value = value == null ? _nullValueSubstiute : (DateTime)value;
			}
			catch (InvalidCastException)
			{
				_control.Value = _nullValueSubstiute;
			}
			

		}

		public override void Dispose()
		{
			_control.ValueChanged -= ValueChangedHandler;
		}
	}
}
