// Stand-in for the viewer's model plumbing (GrapeCity.Viewer.Common: ActiveModel, DisposablesCollection,
// DesignModeDetector, INotificationCollection, the Listen/Observe helpers), written for this project from
// what part 001 calls.
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.ComponentModel;
using System.Linq.Expressions;
using System.Threading;

namespace GrapeCity.Viewer.Common.Model
{
    /// <summary>Base of the observable models: raises PropertyChanged for the property an expression names.</summary>
    public abstract class ActiveModel : INotifyPropertyChanged
    {
        public event PropertyChangedEventHandler PropertyChanged;

        protected void RaisePropertyChanged(string propertyName)
        {
            PropertyChanged?.Invoke(this, new PropertyChangedEventArgs(propertyName));
        }

        protected void RaisePropertyChanged<T>(Expression<Func<T>> property)
        {
            RaisePropertyChanged(ModelExtensions.MemberName(property));
        }

        /// <summary>Stores the value and raises PropertyChanged, unless the field already holds an equal value.</summary>
        protected void SetProperty<T>(Expression<Func<T>> property, ref T field, T value)
        {
            if (EqualityComparer<T>.Default.Equals(field, value))
                return;
            field = value;
            RaisePropertyChanged(property);
        }
    }
}

namespace GrapeCity.Viewer.Common
{
    /// <summary>Disposes everything added to it, in the order added, once.</summary>
    public sealed class DisposablesCollection : IDisposable
    {
        private readonly List<IDisposable> _items = new List<IDisposable>();

        public void Add(params IDisposable[] items) => _items.AddRange(items);

        public void Add(Action dispose) => _items.Add(new ActionDisposable(dispose));

        public void Dispose()
        {
            var items = _items.ToArray();
            _items.Clear();
            foreach (var item in items)
                item.Dispose();
        }
    }

    public static class DesignModeDetector
    {
        /// <summary>False while a forms designer hosts the code.</summary>
        public static bool NotInDesignTool => LicenseManager.UsageMode != LicenseUsageMode.Designtime;
    }

    /// <summary>A read-only list that reports its changes.</summary>
    public interface INotificationCollection<T> : IReadOnlyList<T>, INotifyCollectionChanged, IDisposable
    {
    }

    internal sealed class ActionDisposable : IDisposable
    {
        private Action _action;

        public ActionDisposable(Action action) { _action = action; }

        public void Dispose()
        {
            var action = _action;
            _action = null;
            action?.Invoke();
        }
    }

    /// <summary>Subscriptions to property and collection changes; each returns the IDisposable that ends it.</summary>
    public static class ModelExtensions
    {
        internal static string MemberName(LambdaExpression property)
        {
            var body = property.Body is UnaryExpression u ? u.Operand : property.Body;
            return ((MemberExpression)body).Member.Name;
        }

        public static string GetPropertyName<TSource, TProperty>(this TSource source, Expression<Func<TSource, TProperty>> property)
            => MemberName(property);

        /// <summary>Calls action whenever the named property of source changes.</summary>
        public static IDisposable Listen<TSource, TProperty>(this TSource source, Expression<Func<TSource, TProperty>> property, Action action)
            where TSource : INotifyPropertyChanged
        {
            var name = MemberName(property);
            PropertyChangedEventHandler handler = (s, e) =>
            {
                if (string.IsNullOrEmpty(e.PropertyName) || e.PropertyName == name)
                    action();
            };
            source.PropertyChanged += handler;
            return new ActionDisposable(() => source.PropertyChanged -= handler);
        }

        /// <summary>Follows the path source.first.second: calls action when second changes on the current
        /// first, and when first itself is replaced.</summary>
        public static IDisposable Listen<TSource, TMiddle, TProperty>(this TSource source, Expression<Func<TSource, TMiddle>> first,
            Expression<Func<TMiddle, TProperty>> second, Action action)
            where TSource : INotifyPropertyChanged
            where TMiddle : class, INotifyPropertyChanged
        {
            var getMiddle = first.Compile();
            IDisposable inner = null;
            Action attach = () =>
            {
                inner?.Dispose();
                var middle = getMiddle(source);
                inner = middle?.Listen(second, action);
            };
            attach();
            var outer = source.Listen(first, () =>
            {
                attach();
                action();
            });
            return new ActionDisposable(() =>
            {
                outer.Dispose();
                inner?.Dispose();
            });
        }

        /// <summary>Calls action with the name of every property of source that changes.</summary>
        public static IDisposable Listen(this INotifyPropertyChanged source, Action<string> action)
        {
            PropertyChangedEventHandler handler = (s, e) => action(e.PropertyName);
            source.PropertyChanged += handler;
            return new ActionDisposable(() => source.PropertyChanged -= handler);
        }

        /// <summary>Passes on the changes of the collection the expression reads from source.</summary>
        public static IDisposable ListenCollection<TSource, TCollection>(this TSource source, Expression<Func<TSource, TCollection>> collection,
            Action<NotifyCollectionChangedEventArgs> action)
            where TCollection : INotifyCollectionChanged
        {
            var target = collection.Compile()(source);
            NotifyCollectionChangedEventHandler handler = (s, e) => action(e);
            target.CollectionChanged += handler;
            return new ActionDisposable(() => target.CollectionChanged -= handler);
        }

        /// <summary>Hands onNext the property's current value now and again after every change; with a
        /// context the calls are posted to it.</summary>
        public static IDisposable Observe<TSource, TProperty>(this TSource source, Expression<Func<TSource, TProperty>> property,
            SynchronizationContext context, Action<TProperty> onNext)
            where TSource : INotifyPropertyChanged
        {
            var getValue = property.Compile();
            Action notify = () =>
            {
                if (context == null)
                    onNext(getValue(source));
                else
                    context.Post(_ => onNext(getValue(source)), null);
            };
            var subscription = source.Listen(property, notify);
            notify();
            return subscription;
        }

        public static void ForEach<T>(this IEnumerable<T> items, Action<T> action)
        {
            foreach (var item in items)
                action(item);
        }

        public static Rect ToRect(this System.Drawing.RectangleF r) => new Rect(r.X, r.Y, r.Width, r.Height);
    }
}
