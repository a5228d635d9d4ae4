/*
 * Result arguments that add an analysis period; the parameterless constructor leaves it null for
 * object-initializer use.
 */
using TasUserPeer;

namespace cbdmResultsViewer
{
	public class CalcAnnualResultArgs : CalculateResultArgs
	{
		public AnalysisPeriod AnalysisPeriod;

		public CalcAnnualResultArgs(WizardData wzdData, AnalysisPeriod period)
			: base(wzdData)
		{
			AnalysisPeriod = period;
		}

		public CalcAnnualResultArgs()
		{
		}

	}

}
