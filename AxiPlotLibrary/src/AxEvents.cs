/*
 * Declares one handler signature per event, grouped by what they name: axis changes, hint and
 * label customizing, toolbar actions and removals. Every delegate takes the sender as object plus
 * an argument object whose type is named after that event. Nothing in this file raises or
 * subscribes to these events. Because the second parameter type differs for each delegate, a
 * method written for one event's arguments binds to another delegate only if its parameter type is
 * a common base of both.
 */
namespace AxiPlotLibrary
{
	/// <summary>
	/// The X and Y axis delegates come in separate Min and Span forms, each with its own argument
	/// type.
	/// </summary>
	public delegate void IiXYPlotXEvents_OnXAxisMinChangeEventHandler(object sender, IiXYPlotXEvents_OnXAxisMinChangeEvent e);
	
	public delegate void IiXYPlotXEvents_OnXAxisSpanChangeEventHandler(object sender, IiXYPlotXEvents_OnXAxisSpanChangeEvent e);
	
	public delegate void IiXYPlotXEvents_OnYAxisMinChangeEventHandler(object sender, IiXYPlotXEvents_OnYAxisMinChangeEvent e);
	
	public delegate void IiXYPlotXEvents_OnYAxisSpanChangeEventHandler(object sender, IiXYPlotXEvents_OnYAxisSpanChangeEvent e);
	
	/// <summary>
	/// Each MinSpanChange delegate is paired with a MinSpanChangeFinished delegate of a distinct
	/// argument type, so subscribing to one pair member does not deliver the other.
	/// </summary>
	public delegate void IiXYPlotXEvents_OnXAxisMinSpanChangeEventHandler(object sender, IiXYPlotXEvents_OnXAxisMinSpanChangeEvent e);
	
	public delegate void IiXYPlotXEvents_OnXAxisMinSpanChangeFinishedEventHandler(object sender, IiXYPlotXEvents_OnXAxisMinSpanChangeFinishedEvent e);
	
	public delegate void IiXYPlotXEvents_OnYAxisMinSpanChangeEventHandler(object sender, IiXYPlotXEvents_OnYAxisMinSpanChangeEvent e);
	
	public delegate void IiXYPlotXEvents_OnYAxisMinSpanChangeFinishedEventHandler(object sender, IiXYPlotXEvents_OnYAxisMinSpanChangeFinishedEvent e);
	
	/// <summary>
	/// The hint and label customizing handlers are split per axis direction.
	/// </summary>
	public delegate void IiXYPlotXEvents_OnXAxisCustomizeHintEventHandler(object sender, IiXYPlotXEvents_OnXAxisCustomizeHintEvent e);
	
	public delegate void IiXYPlotXEvents_OnYAxisCustomizeHintEventHandler(object sender, IiXYPlotXEvents_OnYAxisCustomizeHintEvent e);
	
	public delegate void IiXYPlotXEvents_OnXAxisCustomizeLabelEventHandler(object sender, IiXYPlotXEvents_OnXAxisCustomizeLabelEvent e);
	
	public delegate void IiXYPlotXEvents_OnYAxisCustomizeLabelEventHandler(object sender, IiXYPlotXEvents_OnYAxisCustomizeLabelEvent e);
	
	public delegate void IiXYPlotXEvents_OnToolBarButtonClickEventHandler(object sender, IiXYPlotXEvents_OnToolBarButtonClickEvent e);
	
	public delegate void IiXYPlotXEvents_OnToolBarCustomizeHintEventHandler(object sender, IiXYPlotXEvents_OnToolBarCustomizeHintEvent e);

	/// <summary>
	/// There is one removal handler per kind of item, each with its own argument type.
	/// </summary>
	public delegate void IiXYPlotXEvents_OnRemoveAnnotationEventHandler(object sender, IiXYPlotXEvents_OnRemoveAnnotationEvent e);
	
	public delegate void IiXYPlotXEvents_OnRemoveChannelEventHandler(object sender, IiXYPlotXEvents_OnRemoveChannelEvent e);
	
	public delegate void IiXYPlotXEvents_OnRemoveDataCursorEventHandler(object sender, IiXYPlotXEvents_OnRemoveDataCursorEvent e);
	
	public delegate void IiXYPlotXEvents_OnRemoveDataViewEventHandler(object sender, IiXYPlotXEvents_OnRemoveDataViewEvent e);
	
	public delegate void IiXYPlotXEvents_OnRemoveLegendEventHandler(object sender, IiXYPlotXEvents_OnRemoveLegendEvent e);
	
	public delegate void IiXYPlotXEvents_OnRemoveLimitEventHandler(object sender, IiXYPlotXEvents_OnRemoveLimitEvent e);
	
	public delegate void IiXYPlotXEvents_OnRemoveTableEventHandler(object sender, IiXYPlotXEvents_OnRemoveTableEvent e);
	
	public delegate void IiXYPlotXEvents_OnRemoveXAxisEventHandler(object sender, IiXYPlotXEvents_OnRemoveXAxisEvent e);
	
	public delegate void IiXYPlotXEvents_OnRemoveYAxisEventHandler(object sender, IiXYPlotXEvents_OnRemoveYAxisEvent e);
}
