/*
 * Checks that DaylightCalculationSettings built against one open model can be moved to another
 * with T3DDocumentChange and then run there. The zone is chosen by name from the first document;
 * after the change the daylight factor run on the second document leaves its grid on the second
 * document's Office zone.
 */
using DaylightAnalysis.EventArgs;
using Xunit;

namespace DaylightAnalysis.Tests
{
    public class DocumentChangeTests
    {
        [Fact]
        public void SettingsMovedToAnotherDocumentKeepTheZonesCalculationTypes()
        {
            // Model.Make is called twice, so the two documents come from separate files holding
            // the same zone names.
            T3DDocument first = T3DDocument.open(Model.Make(), T3DType.Existing);
            T3DDocument other = T3DDocument.open(Model.Make(), T3DType.Existing);
            var settings = new DaylightCalculationSettings(CalculationTypes.DaylightFactor);
            settings.addZone(first.getZone("Office"), CalculationTypes.DaylightFactor);

            settings.T3DDocumentChange(other);
            // The run is started on the other document, so the result must land on its Office
            // zone, not on the first document's.
            DaylightEventArgs end = Model.Run(other, () => other.startDaylightAnalysis(settings, true));

            Assert.Equal(DaylightEventType.Complete, end.EventType);
            Assert.NotNull(other.getZone("Office").DaylightResults.DaylightFactorGrid);
        }
    }
}
