/*
 * Holds two results: a double ADI_Result and an integer MDI_Hours_Result.
 */
using TasUserPeer;

namespace cbdmResultsViewer
{
	public class AdiMdiResult
	{

		public AdiMdiResult()
		{
		}

		public double ADI_Result
		{
			get;
			set;
		}

		public int MDI_Hours_Result
		{
			get;
			set;
		}

	}

}
