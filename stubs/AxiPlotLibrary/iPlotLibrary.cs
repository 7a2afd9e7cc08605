// Stand-in for the iPlotLibrary interop types of the AxiPlotX ActiveX plot control: the data
// cursor and the axis mode that QUAREZO's plot window sets.
namespace iPlotLibrary
{
	public interface iPlotDataCursorX
	{
		bool Enabled { get; set; }
		bool Visible { get; set; }
	}

	public class iPlotDataCursorXClass : iPlotDataCursorX
	{
		public bool Enabled { get; set; }
		public bool Visible { get; set; }
	}

	public enum TxiPlotAxisMode
	{
		ipamScroll,
		ipamScale
	}
}
