using System;
using System.Collections.Generic;

namespace MilaLia.Core.Bus
{
    public interface IBus
    {
        /// <summary>Drops every subscription of the subscriber.</summary>
        void Remove(object subscriber);
    }

    /// <summary>
    /// The process-wide message bus; it holds its subscribers by weak reference. The parts only
    /// leave it (Remove, when a screen is disposed): nothing subscribes or publishes yet, so
    /// only that side is written.
    /// </summary>
    public sealed class WeakReferenceBus : IBus
    {
        private static readonly WeakReferenceBus instance = new WeakReferenceBus();
        private readonly List<WeakReference> subscribers = new List<WeakReference>();

        private WeakReferenceBus() { }

        public static IBus Instance()
        {
            return instance;
        }

        public void Remove(object subscriber)
        {
            lock (subscribers)
                subscribers.RemoveAll(s => !s.IsAlive || ReferenceEquals(s.Target, subscriber));
        }
    }
}
