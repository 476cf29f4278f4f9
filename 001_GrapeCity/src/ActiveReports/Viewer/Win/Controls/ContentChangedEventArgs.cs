/*
 * Event payload that carries the new typed value, which is set once in the constructor.
 */
using System;

namespace GrapeCity.ActiveReports.Viewer.Win.Controls
{
	internal sealed class ContentChangedEventArgs<T>: EventArgs
	{
		public ContentChangedEventArgs(T value)
		{
			Value = value;
		}

		public T Value { get; private set; }
	}
}
