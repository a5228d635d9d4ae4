/*
 * Deferred index lookups that XmlWrapperReader.SerialiseIndex queues while the target list is
 * still empty; Finalise calls DoIt in repeated passes until each entry's list holds its index.
 */
using System;
using System.Linq;

namespace DaylightAnalysisResults
{
    public class XmlWrapperDelayLoad<T> : XmlWrapperDelayLoadBase
    {
        public System.Collections.ObjectModel.Collection<T> list;
        public int index;
        public Action<T> g;
        public override bool DoIt()
        {
            // Returning false keeps the entry queued for another pass: index 3 waits while the
            // list has only 3 items.
            if (index >= list.Count)
                return false;
            g(list[index]);
            return true;
        }
    }

    public class XmlWrapperDelayLoadList<T> : XmlWrapperDelayLoadBase
    {
        public System.Collections.ObjectModel.Collection<T> list;
        public System.Collections.ObjectModel.Collection<T> val;
        public int index;
        public override bool DoIt()
        {
            if (index >= list.Count)
                return false;
            // Items are appended in the order Finalise runs the entries.
            val.Add(list[index]);
            return true;
        }
    }
}
