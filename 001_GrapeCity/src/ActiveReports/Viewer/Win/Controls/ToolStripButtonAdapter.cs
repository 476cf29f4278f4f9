/*
 * Links a ToolStripButton through caller-supplied delegates. A click reads the value with getValue
 * and reports it, and incoming values are passed to setValue.
 */
using System;
using System.Windows.Forms;

namespace GrapeCity.ActiveReports.Viewer.Win.Controls
{
	internal sealed class ToolStripButtonAdapter<T> : ControlAdapter<T>
	{
		private readonly ToolStripButton _button;
		private readonly Func<ToolStripButton, T> _getValue;
		/// <summary>
		/// Receives every incoming value with no equality check, so the delegate decides what
		/// changes on the button, if anything.
		/// </summary>
		private readonly Action<T> _setValue;

		public ToolStripButtonAdapter(ToolStripButton button, Func<ToolStripButton, T> getValue, Action<T> setValue)
		{
			_getValue = getValue;
			_setValue = setValue;
			_button = button;
			// Only Click is observed, so changes made to the button by other code are not
			// reported.
			_button.Click += OnBtnClick;
		}

		private void OnBtnClick(object sender, EventArgs e)
		{
			OnContentChanged(_getValue(_button));
		}

		protected override void SetValueImpl(T value)
		{
			_setValue(value);
		}

		public override void Dispose()
		{
			_button.Click -= OnBtnClick;
		}
	}
}
