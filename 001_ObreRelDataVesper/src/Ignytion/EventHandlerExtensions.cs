using System;

namespace Ignytion.Core.Extensions.EventHandlerGenericExtensions {
    /// <summary>
    /// Raising of generic event handlers.
    /// </summary>
    public static class EventHandlerExtensions {
        /// <summary>
        /// Calls every subscriber of the handler with the sender and arguments; does nothing when
        /// the handler has no subscribers.
        /// </summary>
        public static void RaiseEvent<T>(this EventHandler<T> handler, object sender, T e) where T : EventArgs {
            if (handler != null) {
                handler(sender, e);
            }
        }
    }
}

// Named by using directives of VesperShape, VesperCivil3DPointGroup and VesperTagCivil3DAlignment;
// none of their members is called.
namespace Ignytion.CommonUtilities { }

namespace Ignytion.Core.Geometry { }
