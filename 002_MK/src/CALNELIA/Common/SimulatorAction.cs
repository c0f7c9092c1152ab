/*
 * Pairs a qualifier index with a string value; it has no behavior of its own.
 */
using CALNELIA.Managers;
using CALNELIA.Common;

namespace CALNELIA.Common
{
	public class SimulatorAction
	{
		public int QualifierIndex;
		public string QualifierValue;
	}
}
