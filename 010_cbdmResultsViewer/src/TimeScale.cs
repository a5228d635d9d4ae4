/*
 * Names three time spans: daily, weekly and monthly.
 */
namespace cbdmResultsViewer
{
    public enum TimeScale { Daily, Weekly, Monthly };
}
