using TasUserPeer;
using cbdmResultsViewer;

namespace cbdmResultsViewer
{
	/// <summary>
	/// Store annual results as an X-Y series.
	/// </summary>

	public class AnnualCBDMResult
	{

		/// <summary>
		/// Parallel arrays; element i of xdata pairs with element i of ydata.
		/// </summary>
		public double[] xdata
		{
			get;
			set;
		}

		public float[] ydata
		{
			get;
			set;
		}

	}

}
