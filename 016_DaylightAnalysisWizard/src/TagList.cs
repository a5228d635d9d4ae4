/*
 * Observable collection of ZoneTag items with no members of its own.
 */
using System.Collections.ObjectModel;

namespace DaylightAnalysisWizard {
    class TagList : ObservableCollection<ZoneTag> {
        public TagList() { }
    }
}
