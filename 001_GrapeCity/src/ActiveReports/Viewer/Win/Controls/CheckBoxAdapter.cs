/*
 * Links a WinForms CheckBox to a bool-valued adapter. User toggles are reported through
 * OnContentChanged, and values set from outside are written to the box only when they differ.
 */
using System;
using System.Windows.Forms;

namespace GrapeCity.ActiveReports.Viewer.Win.Controls
{
	internal sealed class CheckBoxAdapter : ControlAdapter<bool>
	{
		private readonly CheckBox _box;
		/// <summary>
		/// When true, changes to unchecked are not reported, so only checking the box produces a
		/// content change.
		/// </summary>
		private readonly bool _ignoreUncheckedState;

		public CheckBoxAdapter(CheckBox box) : this(box, false)
		{

		}

		public CheckBoxAdapter(CheckBox box, bool ignoreUncheckedState)
		{
			if (box == null)
				throw new ArgumentNullException(nameof(box));
			_ignoreUncheckedState = ignoreUncheckedState;
			_box = box;
			_box.CheckedChanged += OnCheckedChanged;
		}

		private void OnCheckedChanged(object sender, EventArgs e)
		{
			if(_ignoreUncheckedState && !_box.Checked)
				return;

			OnContentChanged(_box.Checked);
		}

		protected override void SetValueImpl(bool value)
		{
			// The comparison skips the assignment when the box already shows the requested state.
			if (_box.Checked != value)
				_box.Checked = value;
		}

		public override void Dispose()
		{
			_box.CheckedChanged -= OnCheckedChanged;
		}
	}
}
