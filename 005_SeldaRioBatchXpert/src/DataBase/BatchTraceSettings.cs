/*
 * Holds the options for batch tracing: three recursion depth limits, each 5 by default, and two
 * switches, both on by default, for following side-product and raw-material transfers.
 */
using System.Runtime.InteropServices;
namespace SeldaRio.BatchXpert.DataBase
{
	[ComVisible(true)]
	public class BatchTraceSettings
	{
		public int RecursionDepth;
		public int RecursionDepthSideProduct;
		public int RecursionDepthRawMaterial;
		public bool RecursiveFollowSideProductTransfers;
		public bool RecursiveFollowRawMaterialTransfers;
		public BatchTraceSettings()
		{
			this.RecursionDepth = 5;
			this.RecursionDepthSideProduct = 5;
			this.RecursionDepthRawMaterial = 5;
			this.RecursiveFollowSideProductTransfers = true;
			this.RecursiveFollowRawMaterialTransfers = true;
		}
	}
}
