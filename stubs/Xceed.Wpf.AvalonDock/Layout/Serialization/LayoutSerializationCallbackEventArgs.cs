// Stand-in for AvalonDock: raised for each content restored from a saved layout.
using System.ComponentModel;

namespace Xceed.Wpf.AvalonDock.Layout.Serialization
{
    public class LayoutSerializationCallbackEventArgs : CancelEventArgs
    {
        public LayoutSerializationCallbackEventArgs(LayoutContent model) { Model = model; }

        public LayoutContent Model { get; private set; }
    }
}
