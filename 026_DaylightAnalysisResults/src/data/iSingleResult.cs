/*
 * Internal contract exposing a ZoneData list through a getter.
 */
using System.Collections.Generic;

namespace DaylightAnalysisResults.data
{
	internal interface iSingleResult
	{
		List<ZoneData> ZoneData { get; }
	}
}
