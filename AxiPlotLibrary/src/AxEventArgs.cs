/*
 * Declares empty classes whose names join the IiXYPlotXEvents_ prefix to an event name of the plot
 * control, so code that names these argument types compiles. None of them can carry any event
 * data.
 */
namespace AxiPlotLibrary
{
	/// <summary>
	/// Argument classes of the plot control's events (AxEvents.cs). Nothing raises or reads them yet, so
	/// they carry no members.
	/// </summary>
	public class IiXYPlotXEvents_OnXAxisMinChangeEvent { }

	public class IiXYPlotXEvents_OnXAxisSpanChangeEvent { }

	public class IiXYPlotXEvents_OnYAxisMinChangeEvent { }

	public class IiXYPlotXEvents_OnYAxisSpanChangeEvent { }

	/// <summary>
	/// The MinSpanChange types come in pairs for each axis: a change class, then a matching
	/// Finished class.
	/// </summary>
	public class IiXYPlotXEvents_OnXAxisMinSpanChangeEvent { }

	public class IiXYPlotXEvents_OnXAxisMinSpanChangeFinishedEvent { }

	public class IiXYPlotXEvents_OnYAxisMinSpanChangeEvent { }

	public class IiXYPlotXEvents_OnYAxisMinSpanChangeFinishedEvent { }

	public class IiXYPlotXEvents_OnXAxisCustomizeHintEvent { }

	public class IiXYPlotXEvents_OnYAxisCustomizeHintEvent { }

	public class IiXYPlotXEvents_OnXAxisCustomizeLabelEvent { }

	public class IiXYPlotXEvents_OnYAxisCustomizeLabelEvent { }

	public class IiXYPlotXEvents_OnToolBarButtonClickEvent { }

	public class IiXYPlotXEvents_OnToolBarCustomizeHintEvent { }

	/// <summary>
	/// From here each Remove class names one kind of plot object: annotation, channel, data cursor,
	/// data view, legend, limit, table, and each axis.
	/// </summary>
	public class IiXYPlotXEvents_OnRemoveAnnotationEvent { }

	public class IiXYPlotXEvents_OnRemoveChannelEvent { }

	public class IiXYPlotXEvents_OnRemoveDataCursorEvent { }

	public class IiXYPlotXEvents_OnRemoveDataViewEvent { }

	public class IiXYPlotXEvents_OnRemoveLegendEvent { }

	public class IiXYPlotXEvents_OnRemoveLimitEvent { }

	public class IiXYPlotXEvents_OnRemoveTableEvent { }

	public class IiXYPlotXEvents_OnRemoveXAxisEvent { }

	public class IiXYPlotXEvents_OnRemoveYAxisEvent { }
}
