namespace GraphControl
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using System.Windows.Forms;

    using Iocomp.Classes;
    using Iocomp.Instrumentation.Plotting;
    using Iocomp.Types;

    using CanCommon;

    /// <summary>
    /// GraphComponent represents a Graph component in a PlotControl
    /// </summary>
    public class GraphComponent
    {
        public static readonly HashSet<string> ExcludedNames = new HashSet<string>() { "GraphComponent", "SingleGraphComponent", "MultiGraphComponent", "DummySingleGraphComponent", "DummyMultiGraphComponent" };

        private struct SignalComponent
        {
            public PlotYAxis YAxis { get; set; }

            public PlotChannelTrace Channel { get; set; }

            public PlotDataCursorChannel CursorSingle { get; set; }

            public PlotDataCursorChannel CursorMulti { get; set; }

            public PlotAnnotationLine AnnotationLine { get; set; }
        };

        private Plot _plot;
        private string _uniqueBindingName;

        private PlotDataView _dataView { get; set; }
        private PlotXAxis _xAxis { get; set; }
        private PlotYAxis _dummyYAxis;

        private List<PlotDataCursorChannel> _dataCursorsTempHiddenMulti { get; set; }
        private List<PlotDataCursorChannel> _dataCursorsVisibleMulti { get; set; }
        private List<PlotDataCursorChannel> _dataCursorsTempHiddenSingle { get; set; }
        private List<PlotDataCursorChannel> _dataCursorsVisibleSingle { get; set; }
        private SortedList<string, DBCSignal> _sortedSignalListByShortname { get; set; }
        private Dictionary<string, SignalComponent> _signalComponents { get; set; }

        public GraphComponent(Plot plot, string uniqueBindingName)
        {
            _signalComponents = new Dictionary<string, SignalComponent>();
            _plot = plot;
            _uniqueBindingName = uniqueBindingName;

            _dataView = new PlotDataView();
            _dataView.Name = _uniqueBindingName;
            _dataView.UserCanEdit = false;
            _plot.DataViews.Add(_dataView);

            _xAxis = new PlotXAxis();
            _xAxis.Name = _uniqueBindingName;
            _xAxis.UserCanEdit = false;
            _xAxis.DockDataViewName = _uniqueBindingName;
            _plot.XAxes.Add(_xAxis);

            // Only graph components whose binding name is one of the excluded kinds get a fallback
            // Y axis; SetVisibility indexes _plot.YAxes by this name, so it assumes that axis
            // exists.
            if (ExcludedNames.Contains(_uniqueBindingName))
            {
                _dummyYAxis = new PlotYAxis();
                _dummyYAxis.Name = _uniqueBindingName;
                _dummyYAxis.UserCanEdit = false;
                _dummyYAxis.DockDataViewName = _uniqueBindingName;
                _plot.YAxes.Add(_dummyYAxis);
            }

            
            _dataCursorsTempHiddenMulti = new List<PlotDataCursorChannel>();
            _dataCursorsVisibleMulti = new List<PlotDataCursorChannel>();
            _dataCursorsTempHiddenSingle = new List<PlotDataCursorChannel>();
            _dataCursorsVisibleSingle = new List<PlotDataCursorChannel>();
        }

        /// <summary>
        /// Adds a SignalComponent to this instance of GraphComponent
        /// </summary>
        /// <param name="signal">DBCSignal containing color, Y min and max values, etc.</param>
        /// <param name="viewState">ViewState (Multi-view or single-view)</param>
        public void AddSignalComponent(DBCSignal signal, PlotControl.ViewState viewState, MouseEventHandler yaxis_click = null, MouseEventHandler datacursor_click = null)
        {
            SignalComponent component = new SignalComponent();

            component.YAxis = new PlotYAxis();
            component.YAxis.Name = signal.SignalUniqueIdentifier ?? "";
            component.YAxis.UserCanEdit = false;
            component.YAxis.DockDataViewName = _uniqueBindingName;
            if (yaxis_click != null)
            {
                component.YAxis.Click += yaxis_click;
            }
            _plot.YAxes.Add(component.YAxis);

            component.Channel = new PlotChannelTrace();
            component.Channel.Name = signal.SignalUniqueIdentifier ?? "";
            component.Channel.UserCanEdit = false;
            component.Channel.YAxisName = signal.SignalUniqueIdentifier ?? "";
            component.Channel.XAxisName = _uniqueBindingName;
            _plot.Channels.Add(component.Channel);

            component.AnnotationLine = new PlotAnnotationLine();
            component.AnnotationLine.ClippingStyle = PlotClippingStyle.Inside;
            component.AnnotationLine.Height = 0;
            component.AnnotationLine.Layer = 100;
            component.AnnotationLine.Width = component.Channel.XMax;
            component.AnnotationLine.X = 0;
            component.AnnotationLine.Y = signal.YAxisMinimumValue;
            component.AnnotationLine.Name = signal.SignalUniqueIdentifier ?? "";
            component.AnnotationLine.TitleText = _uniqueBindingName;
            component.AnnotationLine.YAxisName = signal.SignalUniqueIdentifier ?? "";
            component.AnnotationLine.XAxisName = _uniqueBindingName;
            _plot.Annotations.Add(component.AnnotationLine);

            // Dummy components named after the graph component kinds get no data cursors, so
            // CursorSingle and CursorMulti stay null for them.
            if (!ExcludedNames.Contains(signal.SignalUniqueIdentifier))
            {
                component.CursorSingle = new PlotDataCursorChannel();
                component.CursorSingle.Name = $"{signal.SignalUniqueIdentifier}.{PlotControl.ViewState.Single}";
                component.CursorSingle.Style = PlotDataCursorMultipleStyle.Vertical;
                // Both mouse buttons go to the same handler; if datacursor_click is null,
                // subscribing null is a no-op.
                component.CursorSingle.MouseRight += datacursor_click;
                component.CursorSingle.MouseLeft += datacursor_click;
                // Each new single-view cursor hint is offset by 0.025 per existing cursor in the
                // plot, so hints stack instead of overlapping; e.g. with 4 cursors already added
                // the hint sits at 0.2.
                component.CursorSingle.Hint.Position = 0.1 + _plot.DataCursors.Count * 0.025;
                _plot.DataCursors.Add(component.CursorSingle);

                component.CursorMulti = new PlotDataCursorChannel();
                component.CursorMulti.Name = $"{signal.SignalUniqueIdentifier}.{PlotControl.ViewState.Multi}";
                component.CursorMulti.Style = PlotDataCursorMultipleStyle.Vertical;
                component.CursorMulti.CustomizeHintText += Cursor_CustomizeHintText;
                _plot.DataCursors.Add(component.CursorMulti);
            }

            // Registration happens after all plot objects are added; a duplicate identifier throws
            // here, leaving those plot objects already added to the plot.
            _signalComponents.Add(signal.SignalUniqueIdentifier, component);

            // Must run after the dictionary add, because the property update looks the component
            // up by identifier.
            UpdateSignalComponentProperties(signal, viewState);
        }

        /// <summary>
        /// Called when a cursor is being dragged to perform necessary actions
        /// </summary>
        /// <param name="sender">Reference to object that sent the event</param>
        /// <param name="e">PlotDataCursorCustomizeHintTextEventArgs data</param>
        private void Cursor_CustomizeHintText(object sender, PlotDataCursorCustomizeHintTextEventArgs e)
        {
            // The hint window is shown only while the second pointer lies within the normalized
            // range 0 to 1, i.e. inside the visible data view.
            e.DataCursor.Window.Visible = e.DataCursor.Pointer2.Position <= 1 && e.DataCursor.Pointer2.Position >= 0;
        }

        /// <summary>
        /// Updates the properties of the X-axis, Y-axes, DataCursors, and Channels of this GraphComponent
        /// and sets them to the appropriate ViewState
        /// </summary>
        /// <param name="signal">DBCSignal</param>
        /// <param name="viewState">ViewState (Multi-view or single-view)</param>
        public void UpdateSignalComponentProperties(DBCSignal signal, PlotControl.ViewState viewState)
        {
            GraphComponentPropertySetter.SetDataViewProperties(_dataView, viewState);
            GraphComponentPropertySetter.SetXAxisProperties(_xAxis, viewState);
            // Throws KeyNotFoundException if the signal was never added through
            // AddSignalComponent.
            GraphComponentPropertySetter.SetYAxisProperties(_signalComponents[signal.SignalUniqueIdentifier].YAxis, viewState, signal);
            GraphComponentPropertySetter.SetChannelProperties(_signalComponents[signal.SignalUniqueIdentifier].Channel, viewState, signal);
            GraphComponentPropertySetter.SetAnnotationLineProperties(_signalComponents[signal.SignalUniqueIdentifier].AnnotationLine, _signalComponents[signal.SignalUniqueIdentifier].YAxis, viewState);

            if (!ExcludedNames.Contains(signal.SignalUniqueIdentifier))
            {
                GraphComponentPropertySetter.SetDataCursorProperties(_signalComponents[signal.SignalUniqueIdentifier].CursorSingle, _signalComponents[signal.SignalUniqueIdentifier].YAxis, PlotControl.ViewState.Single);
                GraphComponentPropertySetter.SetDataCursorProperties(_signalComponents[signal.SignalUniqueIdentifier].CursorMulti, _signalComponents[signal.SignalUniqueIdentifier].YAxis, PlotControl.ViewState.Multi);
            }
        }

        /// <summary>
        /// Removes a SignalComponent
        /// </summary>
        /// <param name="signalUniqueIdentifier">Identifier for the  DBCSignal</param>
        public void RemoveSignalComponent(string signalUniqueIdentifier)
        {
            // Removes every plot object owned by the signal before dropping its entry; the
            // dictionary lookup throws if the identifier is unknown.
            _plot.Channels.Remove(_signalComponents[signalUniqueIdentifier].Channel);
            _plot.YAxes.Remove(_signalComponents[signalUniqueIdentifier].YAxis);
            _plot.DataCursors.Remove(_signalComponents[signalUniqueIdentifier].CursorSingle);
            _plot.DataCursors.Remove(_signalComponents[signalUniqueIdentifier].CursorMulti);
            _plot.Annotations.Remove(_signalComponents[signalUniqueIdentifier].AnnotationLine);

            // Cursor tracking lists are purged too, so the show/hide toggles never act on cursors
            // no longer in the plot.
            _dataCursorsTempHiddenSingle.Remove(_signalComponents[signalUniqueIdentifier].CursorSingle);
            _dataCursorsTempHiddenMulti.Remove(_signalComponents[signalUniqueIdentifier].CursorMulti);
            _dataCursorsVisibleSingle.Remove(_signalComponents[signalUniqueIdentifier].CursorSingle);
            _dataCursorsVisibleMulti.Remove(_signalComponents[signalUniqueIdentifier].CursorMulti);

            _signalComponents.Remove(signalUniqueIdentifier);
        }

        /// <summary>
        /// Sets the visibility of this GraphComponent and the SignalComponents contained within it
        /// </summary>
        /// <param name="isComponentVisible">Set if this GraphComponent is visible or not</param>
        /// <param name="signalList">List of DBCSignals representing the SignalComponents in this GraphComponent</param>
        public void SetVisibility(bool isComponentVisible, List<DBCSignal> signalList = null)
        {
            _dataView.Visible = isComponentVisible;

            // If a null or empty DBCSignal list is passed, consider it "hiding" the SignalComponents in this GraphComponent.
            if (signalList == null || _signalComponents.Count <= 0)
            {
                _plot.YAxes[_uniqueBindingName].Visible = false;
                return;
            }

            // Loop through `signalList` and set the visibility of each SignalComponent based on
            // their respective DBCSignal. If the Plot is supposed to be visible still, show only
            // the appropriate SignalComponents that are contained in this GraphComponent.
            bool visibleSignalFound = false;
            foreach (DBCSignal signal in signalList)
            {
                // Every signal in the list must already be registered in this component, otherwise
                // the lookup throws.
                SignalComponent component = _signalComponents[signal.SignalUniqueIdentifier];
                component.YAxis.Visible = signal.VisibleInSingleGraphView && signal.YAxisEnabledSingleGraphView && isComponentVisible;
                
                component = _signalComponents[signal.SignalUniqueIdentifier];
                component.Channel.Visible = signal.VisibleInSingleGraphView && isComponentVisible;

                // Make sure single-view data cursors are not visible if their signal is not visible
                if (!signal.VisibleInSingleGraphView)
                {
                    component = _signalComponents[signal.SignalUniqueIdentifier];
                    PlotDataCursorChannel cursor = component.CursorSingle;
                    cursor.Visible = false;
                    // A hidden signal's cursor is dropped from both tracking lists so a later
                    // show-all toggle does not bring it back.
                    _dataCursorsTempHiddenSingle.Remove(cursor);
                    _dataCursorsVisibleSingle.Remove(cursor);
                }

                if (signal.YAxisEnabledSingleGraphView && signal.VisibleInSingleGraphView)
                {
                    visibleSignalFound = true;
                }
            }

            // Update the visibility of each multiview cursor
            foreach (PlotDataCursorChannel cursor in _dataCursorsVisibleMulti)
            {
                cursor.Visible = false;
            }

            foreach (PlotDataCursorChannel cursor in _dataCursorsVisibleSingle)
            {
                cursor.Visible = true;
            }

            // Make sure the X-Axis has the default Y-Axis parameters (in case they were changed
            // by a SignalCompoennt) and is visible if needed
            if (!visibleSignalFound)
            {
                _plot.YAxes[_uniqueBindingName].Visible = true;
                GraphComponentPropertySetter.SetYAxisProperties(_plot.YAxes[_uniqueBindingName], PlotControl.ViewState.Single);
                GraphComponentPropertySetter.SetXAxisProperties(_xAxis, PlotControl.ViewState.Single);
            }
            else
            {
                _plot.YAxes[_uniqueBindingName].Visible = false;
            }

            // Dock the YAxis of each SignalComponent
            SetSignalComponentDockOrders(signalList);
        }

        
        /// <summary>
        /// Multi-view overload; the third parameter distinguishes it from the single-view overload,
        /// so a call with only two arguments is ambiguous between them.
        /// </summary>
        public void SetVisibility(bool isComponentVisible, List<DBCSignal> signalList = null, int scrollBarValue = 0)
        {
            _dataView.Visible = isComponentVisible;

            int longestYaxisMinMaxLabelWidth = 0;
            int longestSignalShortname = 0;

            // need to sort the list by signal short name because we read the list in by uniqueidentifier and cant assume its sorted
            _sortedSignalListByShortname = new SortedList<string, DBCSignal>();
            List<DBCSignal> enabledSignals = new List<DBCSignal>();
            List<DBCSignal> disabledSignals = new List<DBCSignal>();

            // If a null or empty DBCSignal list is passed, consider it "hiding" the SignalComponents in this GraphComponent.
            if (signalList == null || _signalComponents.Count <= 0)
            {
                _plot.YAxes[_uniqueBindingName].Visible = false;
                return;
            }

            // Loop through `signalList` and set the visibility of each SignalComponent based on
            // their respective DBCSignal. If the Plot is supposed to be visible still, show only
            // the appropriate SignalComponents that are contained in this GraphComponent.
            bool visibleSignalFound = false;

            //loop through each signal to determine which are enabled and get the longest widths
            foreach (DBCSignal signal in signalList)
            {
                int yAxisMinMaxLabelWidth = 0;

                //only keep track of enabled signals that should be visible
                if (signal.VisibleInMultiGraphView == true)
                {
                    yAxisMinMaxLabelWidth = CalculateYaxisMinMaxLableWidth(signal);

                    // Only signals visible in multi view contribute to the longest label width;
                    // hidden ones do not widen the title margins.
                    if (yAxisMinMaxLabelWidth >= longestYaxisMinMaxLabelWidth)
                    {
                        longestYaxisMinMaxLabelWidth = yAxisMinMaxLabelWidth;
                    }
                    
                    // The short name alone could repeat across signals; appending the unique
                    // identifier keeps the SortedList key distinct, because Add throws on a
                    // duplicate key.
                    _sortedSignalListByShortname.Add(signal.SignalShortName + signal.SignalUniqueIdentifier, signal);
                    
                    visibleSignalFound = true;
                }
                //add disabled signals to a list we will use to update their re-dock order so that all signals stay in the same order regardless of being turned on or off
                else
                {
                    disabledSignals.Add(signal);
                }

                //compare signel name length with all signals to get the longest one
                if (signal.SignalShortName.Length > longestSignalShortname)
                {
                    longestSignalShortname = signal.SignalShortName.Length;
                }
            }

            /*
             *  Scrolling works this way
             *  If there are too many signals to show, only a limited number can be displayed at a time.
             *  The scroller moves this window of "slots" down the list to show further signals.
             *  The signals are always sorted by short name, and the graph shows the ones inside the window.
             *  Simple example:
             *  100 signals, one on each GraphComponent
             *  With the scroller at the very top, the first signals in the sorted list are visible
             *  Scrolling down shifts the window by one signal each step
             */

            int counter = 0;
            foreach (KeyValuePair<string, DBCSignal> entry in _sortedSignalListByShortname)
            {
                // Window is inclusive at both ends, so up to MULTI_VIEW_SCROLL_SIZE + 1 signals
                // are shown; e.g. scrollBarValue 3 with a size of 5 shows sorted positions 3
                // through 8.
                bool visible = counter >= scrollBarValue && counter <= scrollBarValue + GraphComponentPropertySetter.MULTI_VIEW_SCROLL_SIZE;
                // Update the visibility of each SignalCompoennt
                if (isComponentVisible && visible)
                {
                    SetSignalComponentVisibility(entry.Value.SignalUniqueIdentifier, true);
                    enabledSignals.Add(entry.Value);

                    // A cursor is reshown only if the user had it visible; scrolling the signal
                    // back into the window restores it without re-adding it.
                    if (_dataCursorsVisibleMulti.Contains(_signalComponents[entry.Value.SignalUniqueIdentifier].CursorMulti))
                    {
                        _signalComponents[entry.Value.SignalUniqueIdentifier].CursorMulti.Visible = true;
                    }
                }
                else
                {
                    SetSignalComponentVisibility(entry.Value.SignalUniqueIdentifier, false);
                    // A signal scrolled out of the window hides its cursor but keeps it in the
                    // visible list, so scrolling back can restore it.
                    _signalComponents[entry.Value.SignalUniqueIdentifier].CursorMulti.Visible = false;
                }
                
                counter++;
            }

            //make sure disabled signals get a proper dock order
            foreach (DBCSignal signal in disabledSignals)
            {
                SetSignalComponentVisibility(signal.SignalUniqueIdentifier, false);

                PlotDataCursorChannel cursor = _signalComponents[signal.SignalUniqueIdentifier].CursorMulti;
                cursor.Visible = false;
                _dataCursorsTempHiddenMulti.Remove(cursor);
                // Signals hidden from multi view lose their cursor from both tracking lists,
                // unlike signals that are merely scrolled out.
                _dataCursorsVisibleMulti.Remove(cursor);
            }

            // Hide the single-view datacursors
            foreach (PlotDataCursorChannel cursor in _dataCursorsVisibleSingle)
            {
                cursor.Visible = false;
            }

            
            if (isComponentVisible)
            {
                // clamp the longest signal shortname length to 35
                if (longestSignalShortname > 35)
                {
                    longestSignalShortname = 35;
                }

                //set the title of each multiview Yaxis accordingly
                foreach (DBCSignal signal in signalList)
                {
                    if (signal.VisibleInMultiGraphView)
                    {
                        GraphComponentPropertySetter.FormatMultiViewTitleText(_signalComponents[signal.SignalUniqueIdentifier].YAxis, PlotControl.ViewState.Multi, signal, longestSignalShortname);
                    }
                }
            }

            // Make sure the X-Axis has the default Y-Axis parameters (in case they were changed
            // by a SignalCompoennt) and is visible if needed
            if (!visibleSignalFound)
            {
                _plot.YAxes[_uniqueBindingName].Visible = true;
                GraphComponentPropertySetter.SetXAxisProperties(_xAxis, PlotControl.ViewState.Multi);
                GraphComponentPropertySetter.SetYAxisProperties(_plot.YAxes[_uniqueBindingName], PlotControl.ViewState.Multi);
            }
            else
            {
                _plot.YAxes[_uniqueBindingName].Visible = false;
            }

            // Dock the YAxis of each SignalComponent
            SetSignalComponentDockOrders(enabledSignals, longestYaxisMinMaxLabelWidth);
        }
        /// <summary>
        /// Sets the visibility of a SignalComponent
        /// </summary>
        /// <param name="signalUniqueIdentifier">Identifier for the DBCSignal</param>
        /// <param name="visible">Visibility</param>
        private void SetSignalComponentVisibility(string signalUniqueIdentifier, bool visible)
        {
            _signalComponents[signalUniqueIdentifier].YAxis.Visible = visible;
            _signalComponents[signalUniqueIdentifier].Channel.Visible = visible;
            _signalComponents[signalUniqueIdentifier].AnnotationLine.Visible = visible;
        }

        /// <summary>
        /// Sets the dock orders of all SignalComponents based on the ViewState (Multi-view or single-view)
        /// </summary>
        /// <param name="signalList">List of DBCSignals representing the SignalComponents in this GraphComponent</param>
        public void SetSignalComponentDockOrders(List<DBCSignal> signalList)
        {
            // Create a SortedList of signal names because the signal list is not ordered by name
            SortedList<string, string> signalDisplayOrder = new SortedList<string, string>();            
            foreach (DBCSignal signal in signalList)
            {
                // Same composite key as in multi view, so both views order signals identically and
                // Add never fails on a shared short name.
                signalDisplayOrder.Add(signal.SignalShortName + signal.SignalUniqueIdentifier, signal.SignalUniqueIdentifier);
            }

            int counter = 0;
            int size = signalDisplayOrder.Count;
            foreach (string uniqueIdentifier in signalDisplayOrder.Values)
            {
                ((PlotLayoutBase)_signalComponents[uniqueIdentifier].YAxis).DockOrder = size - counter;
                ((PlotLayoutDockableDataView)_signalComponents[uniqueIdentifier].YAxis).DockPercentStart = 0.0d;
                ((PlotLayoutDockableDataView)_signalComponents[uniqueIdentifier].YAxis).DockPercentStop = 1.0d;
                ((PlotLayoutAxis)_signalComponents[uniqueIdentifier].YAxis).DockForceStacking = false;
                counter++;
            }
        }

        public void SetSignalComponentDockOrders(List<DBCSignal> signalList, int longestYaxisMinMaxLabelWidth)
        {
            //Sort signals by name because the signal list is not ordered by name
            SortedList<string, DBCSignal> signalDisplayOrder = new SortedList<string, DBCSignal>();
            foreach (DBCSignal signal in signalList)
            {
                if (signal.VisibleInMultiGraphView == true)
                {
                    signalDisplayOrder.Add(signal.SignalShortName + signal.SignalUniqueIdentifier, signal);
                }
            }

            int size = signalDisplayOrder.Count;

            // When no signal is visible in multi view, size is 0 and partition becomes positive
            // infinity; the loop below then runs zero times, so the value is never used.
            double partition = 1.0d / size;
            
            foreach (var entry in signalDisplayOrder.Values.Select((value, index) => new { value, index}))
            {
                string uniqueIdentifier = entry.value.SignalUniqueIdentifier;
                int counter = entry.index;

                int yAxisMinMaxLabelWidth = CalculateYaxisMinMaxLableWidth(entry.value);

                PlotYAxis yAxisComponent = _signalComponents[uniqueIdentifier].YAxis;
                //stops the auto sorting of yaxis
                ((PlotLayoutBase)yAxisComponent).DockOrder = 0;
                
                // now set the start and stop percentage for each YAxisComponent. This avoids YAxisComponents from auto stacking next to eachother
                ((PlotLayoutDockableDataView)yAxisComponent).DockPercentStart = (size - counter - 1) * partition;
                ((PlotLayoutDockableDataView)yAxisComponent).DockPercentStop = (size - counter) * partition;

                //fixes the minmax label cutting off into the dataview
                ((PlotLayoutAxis)yAxisComponent).DockStackingEndsMargin = -0.25;

                //force it to use the percent start and stop properties
                ((PlotLayoutAxis)yAxisComponent).DockForceStacking = true;

                // match each YAxis title margin to the longest yaxis label width, scaled by the title font size, so that the titles all start at the same point
                yAxisComponent.Title.MarginSpacing = (longestYaxisMinMaxLabelWidth - yAxisMinMaxLabelWidth) / (yAxisComponent.Title.Font.Size / 6) - 1.5;
            }

        }
        
        /// <summary>
        /// Sets the YAxis grid lines of the SignalComponent at the bottom
        /// </summary>
        /// <param name="viewState"></param>
        public void SetYAxisGridlines(PlotControl.ViewState viewState)
        {
            // Gridline adjustment applies only to single view; in multi view each axis keeps its
            // own gridlines.
            if (viewState == PlotControl.ViewState.Multi)
            {
                return;
            }

            // 100 acts as an upper bound; if no visible axis has a lower DockOrder, only axes
            // whose order equals 100 get default gridlines and every other axis is hidden.
            int lowestAxisDockOrder = 100;

            foreach (SignalComponent component in _signalComponents.Values)
            {
                if (component.YAxis.Visible && component.YAxis.DockOrder < lowestAxisDockOrder)
                {
                    lowestAxisDockOrder = component.YAxis.DockOrder;
                }
            }

            foreach (SignalComponent component in _signalComponents.Values)
            {
                // Visibility is not checked here, so a hidden axis sharing the lowest dock order
                // also receives default gridlines.
                if (component.YAxis.DockOrder == lowestAxisDockOrder)
                {
                    GraphComponentPropertySetter.SetSingleViewYAxisGridlines(component.YAxis, GraphComponentPropertySetter.GridlineVisibility.Default);
                }
                else
                {
                    GraphComponentPropertySetter.SetSingleViewYAxisGridlines(component.YAxis, GraphComponentPropertySetter.GridlineVisibility.Hidden);
                }
            }
        }

        /// <summary>
        /// Adds data points with parameters ('signalX' and 'signalY') to the channel of a SignalComponent
        /// </summary>
        /// <param name="signalUniqueIdentifier">Identifier of the signal</param>
        /// <param name="signalX">Timestamp x-axis value</param>
        /// <param name="signalY">Signal y-axix value</param>
        /// <returns>False if the timestamp is zero and the value was disregarded, otherwise true</returns>
        public bool AddSignalValue(string signalUniqueIdentifier, double signalX, double signalY)
        {
            // Disregard messages with a timestamp x-axis of 0
            if (signalX == 0)
            {
                return false;
            }

            // Any failure, including an unknown identifier, is only written to the console; the
            // method still returns true.
            try
            {
                _signalComponents[signalUniqueIdentifier].Channel.AddXY(signalX, signalY);
            }
            catch (Exception)
            {
                Console.WriteLine("Graphing error: could not add message to graph.");
            }
            
            return true;
        }

        public double GetLastValue(string signalUniqueIdentifier)
        {
            return _signalComponents[signalUniqueIdentifier].Channel.YLast;
        }

        public double GetMinValue(string signalUniqueIdentifier)
        {
            return _signalComponents[signalUniqueIdentifier].Channel.YMin;
        }

        public double GetMaxValue(string signalUniqueIdentifier)
        {
            return _signalComponents[signalUniqueIdentifier].Channel.YMax;
        }

        public List<string> GetSignalComponentUniqueIdentifiers()
        {
            return _signalComponents.Keys.ToList();
        }

        public int CalculateYaxisMinMaxLableWidth(DBCSignal signal)
        {
            //initialize the best width
            int maxWidth = 0;

            //get the length of the min and max in whole digit characters
            int minMaxWidthWhole = Math.Max(signal.YAxisMaximumValue.ToString().Split(',')[0].Length,
                signal.YAxisMinimumValue.ToString().Split(',')[0].Length
            );

            //append the precision to the max width
            maxWidth = maxWidth + minMaxWidthWhole + ((TextFormatDouble)_signalComponents[signal.SignalUniqueIdentifier].YAxis.TextFormatting).Precision;

            return maxWidth;
        }



        public List<PlotYAxis> GetSignalComponentYAxes()
        {
            List<PlotYAxis> componentYAxes = new List<PlotYAxis>();
            foreach (SignalComponent component in _signalComponents.Values.ToList())
            {
                componentYAxes.Add(component.YAxis);
            }

            return componentYAxes;
        }

        public PlotXAxis GetXAxis()
        {
            return _xAxis;
        }

        /// <summary>
        /// Clears SignalComponents, and cursors (including hidden cursors) in this GraphCompoennt
        /// </summary>
        public void Clear()
        {
            // Makes a copy of _signalComponents to avoid modifying the collection while iterating it
            List<SignalComponent> temp = new List<SignalComponent>(_signalComponents.Values);

            foreach (SignalComponent component in temp)
            {
                // Channel names equal the signal identifiers, so they serve as the dictionary keys
                // here.
                RemoveSignalComponent(component.Channel.Name);
            }

            // Clearing the four cursor tracking lists is redundant after RemoveSignalComponent,
            // but it also resets lists that may contain cursors of other signals; the loops then
            // find no components.
            ResetAllDatacursors(PlotControl.ViewState.Multi);
            ResetAllDatacursors(PlotControl.ViewState.Single);
            _signalComponents.Clear();
        }

        /// <summary>
        /// Clears the plot's data
        /// </summary>
        public void ClearData()
        {
            _plot.ClearAllData();
        }

        /// <summary>
        /// Show or hide all data cursors
        /// </summary>
        /// <param name="viewState">ViewState (Multi-view or single-view)</param>
        public void ShowHideAllDatacursors(PlotControl.ViewState viewState)
        {
            List<PlotDataCursorChannel> visibleCursorsList = viewState == PlotControl.ViewState.Single ? _dataCursorsVisibleSingle : _dataCursorsVisibleMulti;
            List<PlotDataCursorChannel> tempCursorsHidden = viewState == PlotControl.ViewState.Single ? _dataCursorsTempHiddenSingle : _dataCursorsTempHiddenMulti;

            // The toggle goes through three states: hide every visible cursor and remember it,
            // restore the remembered ones, or, when nothing has been shown yet, show the
            // alphabetically first cursor of this view.
            if (visibleCursorsList.Count > 0)
            {
                foreach (PlotDataCursorChannel cursor in visibleCursorsList)
                {
                    if (cursor.Visible)
                    {
                        cursor.Visible = false;
                        // Only cursors actually visible are remembered, so the restore step
                        // re-shows exactly those.
                        tempCursorsHidden.Add(cursor);
                    }
                }
                visibleCursorsList.Clear();
            }
            else if (tempCursorsHidden.Count > 0)
            {
                foreach (PlotDataCursorChannel cursor in tempCursorsHidden)
                {
                    cursor.Visible = true;
                    visibleCursorsList.Add(cursor);
                }
                tempCursorsHidden.Clear();
            }
            else if (_plot.DataCursors.Count != 0)
            {
                SortedList<string, PlotDataCursorChannel> visibleCursorsListTemp = new SortedList<string, PlotDataCursorChannel>();

                // Plot.DataCursors holds cursors of every graph component in the plot, not only
                // this one's.
                foreach (PlotDataCursorChannel cursor in _plot.DataCursors)
                {
                    // Is the DataCursor visible?
                    bool channel_condition = cursor.Channel.Visible;

                    // Does the DataCursor belong to the current ViewState?
                    bool name_condition1 = cursor.Name.Split('.').Last() == viewState.ToString();

                    // Is the DataCursor visible and named accordingly?
                    bool name_condition2 = name_condition1 && cursor.Channel.Visible && cursor.Name.Split('.').Last() == viewState.ToString();

                    if (channel_condition && name_condition2)
                    {
                        // DataCursor belongs in the current ViewState
                        // Use the legend label to sort the DataCursors
                        string legendLabel = (viewState == PlotControl.ViewState.Single) ? cursor.YAxis.TitleText.Split(' ').First() : cursor.YAxis.TitleText.Split('\n').First().Replace("\u00A0", "");
                        // Indexer assignment means two cursors with the same label keep only the
                        // last one instead of throwing.
                        visibleCursorsListTemp[legendLabel] = cursor;
                    }
                }

                // Show the first DataCursor from the alphabet
                PlotDataCursorChannel dataCursor = visibleCursorsListTemp.FirstOrDefault().Value;

                if (dataCursor != null)
                {
                    dataCursor.Visible = true;
                    visibleCursorsList.Add(dataCursor);
                }
            }
            else
            {
                MessageBox.Show("Configure signals first to be able to show datacursors.", "Could not show datacursors",
                    MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation);

                return;
            }
        }

        /// <summary>
        /// Show or hide a particular data cursor
        /// </summary>
        /// <param name="selectedItem">DataGridViewRow of selected DBCSignal</param>
        /// <param name="viewState">ViewState (Multi-view or single-view)</param>
        /// <returns></returns>
        public PlotDataCursorChannel ShowHideDatacursor(DataGridViewRow selectedItem, PlotControl.ViewState viewState)
        {
            // Pass the relevant lists of cursors
            List<PlotDataCursorChannel> visibleCursorsList = viewState == PlotControl.ViewState.Single ? _dataCursorsVisibleSingle : _dataCursorsVisibleMulti;
            List<PlotDataCursorChannel> tempCursorsHidden = viewState == PlotControl.ViewState.Single ? _dataCursorsTempHiddenSingle : _dataCursorsTempHiddenMulti;

            foreach (PlotDataCursorChannel cursor in _plot.DataCursors)
            {
                // Row Tag is expected to hold the signal identifier so the formatted name matches
                // the cursor naming used in AddSignalComponent.
                if (string.Format("{0}.{1}", selectedItem.Tag, viewState) == cursor.Name)
                {
                    // If the cursor is already visible
                    if (cursor.Visible)
                    {
                        cursor.Visible = false;
                        visibleCursorsList.Remove(cursor);
                        tempCursorsHidden.Remove(cursor);
                    }
                    else if (cursor.Channel.Visible)
                    {
                        cursor.Visible = true;
                        visibleCursorsList.Add(cursor);
                    }

                    return cursor;
                }
            }

            // No cursors found
            return new PlotDataCursorChannel();
        }

        /// <summary>
        /// Reset all data cursors of specified ViewState
        /// </summary>
        /// <param name="viewState">ViewState (Multi-view or single-view)</param>
        public void ResetAllDatacursors(PlotControl.ViewState viewState)
        {
            if (viewState == PlotControl.ViewState.Single)
            {
                _dataCursorsTempHiddenSingle.Clear();
                _dataCursorsVisibleSingle.Clear();

                // Throws NullReferenceException if a dummy component without cursors is registered
                // here, since CursorSingle is null for those.
                foreach (SignalComponent component in _signalComponents.Values)
                {
                    component.CursorSingle.Style = PlotDataCursorMultipleStyle.Vertical;
                    // Single cursors return to the middle of the view (position 0.5) and vertical
                    // style.
                    component.CursorSingle.Pointer1.Position = 0.5;
                    component.CursorSingle.Visible = false;
                }
            }
            else
            {
                _dataCursorsTempHiddenMulti.Clear();
                _dataCursorsVisibleMulti.Clear();

                foreach (SignalComponent component in _signalComponents.Values)
                {
                    component.CursorMulti.Visible = false;
                }
            }
        }

        /// <summary>
        /// Add a data cursor to a list of all visible cursors
        /// </summary>
        /// <param name="cursor">Data cursor</param>
        /// <param name="viewState">ViewState (Multi-view or single-view)</param>
        public void AddDataCursorToVisibleList(PlotDataCursorChannel cursor, PlotControl.ViewState viewState)
        {
            if (viewState == PlotControl.ViewState.Single)
            {
                _dataCursorsVisibleSingle.Add(cursor);
            }
            else
            {
                // No duplicate check; adding a cursor twice leaves two entries, and one Remove
                // clears only the first.
                _dataCursorsVisibleMulti.Add(cursor);
            }
        }
        
        /// <summary>
        /// Checks if the datacursor for a signal is visible 
        /// </summary>
        /// <param name="signal">DBCSignal</param>
        /// <param name="viewState">ViewState (Multi-view or single-view)</param>
        /// <returns>Boolean indicating visible datacursor</returns>
        public bool DatacursorVisible(DBCSignal signal, PlotControl.ViewState viewState)
        {
            PlotDataCursorChannel lookupCursor;

            if (viewState == PlotControl.ViewState.Single)
            {
                lookupCursor = _dataCursorsVisibleSingle.FirstOrDefault(c => c.Name == $"{signal.SignalUniqueIdentifier}.{viewState}");
            }
            else
            {
                lookupCursor = _dataCursorsVisibleMulti.FirstOrDefault(c => c.Name == $"{signal.SignalUniqueIdentifier}.{viewState}");
            }

            if (lookupCursor != null)
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Resumes the tracking value in this X-Axis
        /// </summary>
        public void ResumeTracking()
        {
            _xAxis.Tracking.Enabled = true;
        }
        
        /// <summary>
        /// Pauses the tracking value in this X-Axis
        /// </summary>
        public void PauseTracking()
        {
            _xAxis.Tracking.Enabled = false;
        }

        /// <summary>
        /// Gets if the tracking value is enabled in this X-Axis
        /// </summary>
        /// <returns></returns>
        public bool GetTracking()
        {
            return _xAxis.Tracking.Enabled;
        }

        /// <summary>
        /// Sets the X-axis min value to 0 and span to default value
        /// </summary>
        public void ResetXAxis()
        {
            // Restores the initial window starting at time 0 with the default span.
            _xAxis.Min = 0;
            _xAxis.Span = GraphComponentPropertySetter.DEFAULT_X_AXIS_SPAN;
        }

        public void UpdateDecimalAmountOnAxis()
        {
            GraphComponentPropertySetter.UpdateDecimalsOnAxis(_xAxis);
        }

        public int CountVisibleInMultiview(List<DBCSignal> signalList)
        {
            int count = 0;

            foreach (DBCSignal signal in signalList)
            {
                if (signal.VisibleInMultiGraphView)
                {
                    count++;
                }
            }

            return count;
        }

        public SortedList<string, DBCSignal> GetSortedVisibleInMultiView()
        {
            return this._sortedSignalListByShortname;
        }
    }
}
