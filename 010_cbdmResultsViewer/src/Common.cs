/*
 * Builds annual calculation arguments from viewer data: map values come from the wizard data,
 * radiation from the weather, the period from HourFilter, and the peak ratio fixed at 2.0.
 */
using System.Windows.Forms;
using TasUserPeer;

namespace cbdmResultsViewer
{
	static class Common
	{

		public static CalcAnnualResultArgs getCalcArgsFromViewerData(ViewerData _viewerData)
		{
			return new CalcAnnualResultArgs()
			{
				MapDirect = _viewerData.WizardData.MapDirectEff,
				MapDiffuse = _viewerData.WizardData.MapDiffuseEff,
				peakDirDiffRatio = 2.0f,
				GlobalRadiation = _viewerData.WeatherData.GlobalRadiation,
				DiffuseRadiation = _viewerData.WeatherData.DiffuseRadiation,
				AnalysisPeriod = _viewerData.HourFilter
			};
		}

	}

}
