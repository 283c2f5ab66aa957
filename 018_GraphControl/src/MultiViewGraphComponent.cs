/*
 * Builds one data view and its x axis on a shared Iocomp Plot, then adds a y axis, trace channel,
 * annotation line and data cursor for each DBC signal, all named "<signal id>.Multi" from the view
 * state and kept in a dictionary keyed by signal id. AddSignalComponent must run for an id before
 * UpdateSignalComponentProperties, SetVisibility, SetSignalComponentDockOrders or
 * RemoveSignalComponent use it, because they index the dictionary directly and throw
 * KeyNotFoundException otherwise. Cursor visibility is tracked in three lists (all cursors,
 * cursors shown, cursors temporarily hidden), and ShowHideAllDatacursors cycles between them.
 * Styling is delegated to GraphComponentPropertySetter.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using CanCommon;
using Iocomp.Classes;
using Iocomp.Instrumentation.Plotting;
using Iocomp.Types;

namespace GraphControl
{
    public class MultiViewGraphComponent
    {
        /// <summary>
        /// Static, so it is shared by every instance; SetSignalComponentDockOrders overwrites it
        /// with the visible-signal count from its latest call.
        /// </summary>
        public static int CountVisibleInMultiGraphView;

        private Plot _plot;
        /// <summary>
        /// Used as the name of the data view and x axis, and as the XAxisName of every channel and
        /// annotation, which links them by name.
        /// </summary>
        private string _uniqueBindingName;
        private PlotDataView _dataView { get; set; }
        private PlotXAxis _xAxis { get; set; }

        // Needed for toggling visibility of all datacursors
        private List<PlotDataCursorChannel> _dataCursors { get; set; }
        /// <summary>
        /// Cursors hidden by ShowHideAllDatacursors that its next call can show again.
        /// </summary>
        private List<PlotDataCursorChannel> _dataCursorsTempHidden { get; set; }
        /// <summary>
        /// Cursors shown through this class; ShowHideAllDatacursors hides these first.
        /// </summary>
        private List<PlotDataCursorChannel> _dataCursorsVisible { get; set; }

        /// <summary>
        /// Keyed by SignalUniqueIdentifier; Dictionary.Add throws ArgumentException for a duplicate
        /// id.
        /// </summary>
        private Dictionary<string, SignalComponent> _signalComponents { get; set; }

        /// <summary>
        /// A value type: reading it from the dictionary gives a copy, but its properties reference
        /// the live plot objects, so changes made through the copy reach the plot.
        /// </summary>
        private struct SignalComponent
        {
            public PlotYAxis YAxis { get; set; }
            public PlotChannelTrace Channel { get; set; }
            public PlotDataCursorChannel Cursor { get; set; }
            public PlotAnnotationLine AnnotationLine { get; set; }
        }

        /// <summary>
        /// Formatted into every per-signal name, so each name ends in ".Multi".
        /// </summary>
        private PlotControl.ViewState _componentViewState = PlotControl.ViewState.Multi;


        // CONSTRUCTION
        public MultiViewGraphComponent(Plot plot, string uniqueBindingName)
        {
            _signalComponents = new Dictionary<string, SignalComponent>();

            _plot = plot;
            _uniqueBindingName = uniqueBindingName;

            _dataView = new PlotDataView();
            _dataView.Name = _uniqueBindingName;
            _dataView.UserCanEdit = false;
            // The data view is added before the x axis, which docks to it by name.
            _plot.DataViews.Add(_dataView);

            _xAxis = new PlotXAxis();
            _xAxis.Name = _uniqueBindingName;
            _xAxis.UserCanEdit = false;

            // Creates each new DataView can (layer on top of the others)
            _xAxis.DockDataViewName = _uniqueBindingName;
            _plot.XAxes.Add(_xAxis);

            _dataCursors = new List<PlotDataCursorChannel>();
            _dataCursorsTempHidden = new List<PlotDataCursorChannel>();
            _dataCursorsVisible = new List<PlotDataCursorChannel>();

            // Styling runs after both objects are added to the plot.
            GraphComponentPropertySetter.SetDataViewProperties(_dataView, _componentViewState);
            GraphComponentPropertySetter.SetXAxisProperties(_xAxis, _componentViewState);
        }


        // ADDING COMPONENTS
        public void AddSignalComponent(DBCSignal signal)
        {
            // YAXIS
            SignalComponent signalComponent = new SignalComponent();
            signalComponent.YAxis = new PlotYAxis();
            // For id "S1" this gives "S1.Multi"; the channel and annotation use the same string as
            // YAxisName to bind to this axis.
            signalComponent.YAxis.Name = string.Format("{0}.{1}", signal.SignalUniqueIdentifier, _componentViewState);
            signalComponent.YAxis.UserCanEdit = false;

            signalComponent.YAxis.DockDataViewName = _uniqueBindingName;
            _plot.YAxes.Add(signalComponent.YAxis);

            // CHANNEL
            signalComponent.Channel = new PlotChannelTrace();
            signalComponent.Channel.Name = string.Format("{0}.{1}", signal.SignalUniqueIdentifier, _componentViewState);
            signalComponent.Channel.UserCanEdit = false;
            signalComponent.Channel.YAxisName = string.Format("{0}.{1}", signal.SignalUniqueIdentifier, _componentViewState);
            signalComponent.Channel.XAxisName = _uniqueBindingName;
            _plot.Channels.Add(signalComponent.Channel);

            // ANNOTATION
            signalComponent.AnnotationLine = new PlotAnnotationLine();
            signalComponent.AnnotationLine.ClippingStyle = PlotClippingStyle.Clip;
            // With Height 0 the line keeps one Y value, the signal's minimum, from X 0 over the
            // channel's XMax at creation time.
            signalComponent.AnnotationLine.Height = 0;
            signalComponent.AnnotationLine.Layer = 100;
            signalComponent.AnnotationLine.Width = signalComponent.Channel.XMax;
            signalComponent.AnnotationLine.X = 0;
            signalComponent.AnnotationLine.Y = signal.YAxisMinimumValue;

            signalComponent.AnnotationLine.Name = string.Format("{0}.{1}", signal.SignalUniqueIdentifier, _componentViewState);
            signalComponent.AnnotationLine.TitleText = _uniqueBindingName;

            signalComponent.AnnotationLine.YAxisName = string.Format("{0}.{1}", signal.SignalUniqueIdentifier, _componentViewState);
            signalComponent.AnnotationLine.XAxisName = _uniqueBindingName;

            _plot.Annotations.Add(signalComponent.AnnotationLine);

            // CURSOR
            signalComponent.Cursor = new PlotDataCursorChannel();
            signalComponent.Cursor.Name = string.Format("{0}.{1}", signal.SignalUniqueIdentifier, _componentViewState);
            signalComponent.Cursor.Style = PlotDataCursorMultipleStyle.DifferenceXY;

            // Shows or hides the cursor's readout window as its second pointer moves.
            signalComponent.Cursor.CustomizeHintText += Cursor_CustomizeHintText;
            
            _plot.DataCursors.Add(signalComponent.Cursor);

            //ADD TO LISTS
            _dataCursors.Add(signalComponent.Cursor);
            // Added before UpdateSignalComponentProperties, which looks the id up; a duplicate id
            // throws here after the plot objects were already added.
            _signalComponents.Add(signal.SignalUniqueIdentifier, signalComponent);

            // SET VALUES
            UpdateSignalComponentProperties(signal);
        }
        
        private void Cursor_CustomizeHintText(object sender, PlotDataCursorCustomizeHintTextEventArgs e)
        {
            // The window is visible only while Pointer2.Position lies within 0 to 1 inclusive; 1.2
            // or -0.1 hides it, 0.5 shows it.
            if( e.DataCursor.Pointer2.Position > 1 || e.DataCursor.Pointer2.Position < 0 )
            {
                e.DataCursor.Window.Visible = false;
            }
            else
            {
                e.DataCursor.Window.Visible = true;
            }
        }

        // PROPERTIES
        public void UpdateSignalComponentProperties(DBCSignal signal)
        {
            // Each setter call reads the entry by id, so the signal must already have been added.
            GraphComponentPropertySetter.SetYAxisProperties(_signalComponents[signal.SignalUniqueIdentifier].YAxis,
                _componentViewState, signal);

            GraphComponentPropertySetter.SetChannelProperties(_signalComponents[signal.SignalUniqueIdentifier].Channel,
                _componentViewState, signal);

            // The cursor and annotation are styled against the signal's own y axis.
            GraphComponentPropertySetter.SetDataCursorProperties(_signalComponents[signal.SignalUniqueIdentifier].Cursor,
                _signalComponents[signal.SignalUniqueIdentifier].YAxis, _componentViewState);

            GraphComponentPropertySetter.SetAnnotationLineProperties(_signalComponents[signal.SignalUniqueIdentifier].AnnotationLine,
                _signalComponents[signal.SignalUniqueIdentifier].YAxis, _componentViewState);
        }


        // REMOVING COMPONENTS
        public void RemoveSignalComponent(string signalUniqueIdentifier)
        {
            // If the id is absent, this first lookup throws before anything is removed.
            _plot.Channels.Remove(_signalComponents[signalUniqueIdentifier].Channel);
            _plot.YAxes.Remove(_signalComponents[signalUniqueIdentifier].YAxis);
            _plot.DataCursors.Remove(_signalComponents[signalUniqueIdentifier].Cursor);
            _plot.Annotations.Remove(_signalComponents[signalUniqueIdentifier].AnnotationLine);

            // The cursor leaves all three tracking lists so no show/hide toggle can bring it back.
            _dataCursorsTempHidden.Remove(_signalComponents[signalUniqueIdentifier].Cursor);
            _dataCursorsVisible.Remove(_signalComponents[signalUniqueIdentifier].Cursor);
            _dataCursors.Remove(_signalComponents[signalUniqueIdentifier].Cursor);

            // The entry is removed last because every earlier line looks it up.
            _signalComponents.Remove(signalUniqueIdentifier);
        }


        // VISIBILITY
        /// <summary>
        /// Updates visibility values on all components.
        /// </summary>
        public void SetVisibility(bool isComponentVisible, List<DBCSignal> signalList = null)
        {
            ((PlotObject)_dataView).Visible = isComponentVisible;

            // Width of the longest visible short name, used to pad titles to a common width.
            int longestSignalName = 0;

            // With no list only the data view changes; the early return also skips setting x-axis
            // visibility at the end.
            if (signalList == null)
            {
                return;
            }

            foreach (DBCSignal signal in signalList)
            {
                // The y axis needs both the component and the signal visible; channel and
                // annotation follow only the signal's flag.
                _signalComponents[signal.SignalUniqueIdentifier].YAxis.Visible = isComponentVisible && signal.VisibleInMultiGraphView;

                _signalComponents[signal.SignalUniqueIdentifier].Channel.Visible = signal.VisibleInMultiGraphView;

                _signalComponents[signal.SignalUniqueIdentifier].AnnotationLine.Visible = signal.VisibleInMultiGraphView;
                // A hidden signal's cursor is hidden and dropped from both toggle lists, but stays
                // in _dataCursors.
                if (!signal.VisibleInMultiGraphView)
                {
                    var plotDataCursorChannel = _signalComponents[signal.SignalUniqueIdentifier].Cursor;
                    plotDataCursorChannel.Visible = false;
                    _dataCursorsTempHidden.Remove(plotDataCursorChannel);
                    _dataCursorsVisible.Remove(plotDataCursorChannel);
                }

                // Get the length of the longest visible signalname (used in title)
                if (signal.SignalShortName.Length > longestSignalName && signal.VisibleInMultiGraphView)
                {
                    longestSignalName = signal.SignalShortName.Length;
                }
            }


            foreach (DBCSignal signal in signalList)
            {
                // Format signalnames so that all graphs occupy the same amount of horizontal space.
                if (isComponentVisible)
                {
                    // Caps the width at 35; a longest visible name of 50 characters pads titles to
                    // 35.
                    if (longestSignalName > 35)
                    {
                        longestSignalName = 35;
                    }
                    if (signal.VisibleInMultiGraphView)
                    {
                        // Titles are formatted only when the component is shown, and only for
                        // visible signals.
                        GraphComponentPropertySetter.FormatMultiViewTitleText(_signalComponents[signal.SignalUniqueIdentifier].YAxis, _componentViewState, signal, longestSignalName);
                    }
                }
            }

            // Reached only when a signal list was given.
            _xAxis.Visible = isComponentVisible;
        }


        // POSITIONS
        public void SetSignalComponentDockOrders(List<DBCSignal> signalList)
        {
            // Sort the visible signals alphabetically (shortname + uniqueid)
            SortedList<string,string> SignalsSortedList = new SortedList<string,string>();
            // Keys are short name plus id, so SortedList orders by name first under the default
            // string comparer; the value is the id used for lookups.
            foreach (DBCSignal signal in signalList)
            {
                if (signal.VisibleInMultiGraphView)
                {
                    SignalsSortedList.Add(signal.SignalShortName + signal.SignalUniqueIdentifier, signal.SignalUniqueIdentifier);
                }
            }

            CountVisibleInMultiGraphView = SignalsSortedList.Count;
            int nbrOfViewableSignals = CountVisibleInMultiGraphView;
            // With no visible signals this is positive infinity, but the loop below then assigns
            // no bands.
            double percentage = 1.0/ nbrOfViewableSignals;

            // Dock from the top down to get the graphs in alphabetical order
            foreach (var tuple in SignalsSortedList.Values.Select((value,index) => new { value, index }))
            {
                var value = tuple.value;
                var index = tuple.index;
                
               PlotYAxis plotYAxis = _signalComponents[value].YAxis;

               plotYAxis.DockOrder = 0;
               // Bands run top down: with 3 signals percentage is 1/3, index 0 gets 2/3 to 1,
               // index 1 gets 1/3 to 2/3, and index 2 gets 0 to 1/3.
               plotYAxis.DockPercentStart = (nbrOfViewableSignals - index - 1) * percentage;
               plotYAxis.DockPercentStop = (nbrOfViewableSignals - index) * percentage;
               plotYAxis.DockStackingEndsMargin = -0.25;
               plotYAxis.DockForceStacking = true;
            }
        }


        // DATA
        public bool AddSignalValue(string signalUniqueIdentifier, double signalX, double signalY)
        {
            //Means that the timestamp is missing from this signal and therefore will not be added to graph.
            if (signalX == 0)
            {
                return false;
            }

            // A failing AddXY, or an unknown id since the lookup is inside the try, is only
            // logged, and the method still returns true; true means the timestamp was present, not
            // that the point was plotted.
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


        // MISC
        public List<string> GetSignalComponentUniqueIdentifiers()
        {
            // Returns a copy of the keys, so callers can remove components while iterating it.
            return _signalComponents.Keys.ToList();
        }

        public PlotXAxis GetXAxis()
        {
            return _xAxis;
        }

        public void Clear()
        {
            // Iterates a copy because RemoveSignalComponent changes the dictionary; the id is
            // recovered by stripping ".Multi" from the channel name, so "S1.Multi" gives "S1".
            foreach (var signalComponent in new List<SignalComponent>(_signalComponents.Values))
            {
                RemoveSignalComponent(signalComponent.Channel.Name.Replace(String.Format(".{0}",_componentViewState),""));
            }
            // The loop has already emptied the lists, so ResetAllDatacursors finds no cursors to
            // restyle and only clears its lists.
            _dataCursors.Clear();
            ResetAllDatacursors();
            _signalComponents.Clear();
        }

        public void ClearData()
        {
            // Called on the whole Plot, so it is not limited to this component's channels.
            _plot.ClearAllData();
        }

        public void ShowHideAllDatacursors()
        {
            // Toggle order: hide whatever is shown, else show what was temporarily hidden, else
            // show one cursor, else warn that none exist.
            if (_dataCursorsVisible.Count > 0)
            {
                // HIDE ALL VISIBLE
                foreach (PlotDataCursorChannel cursor in _dataCursorsVisible)
                {
                    // Only do something if the cursor is visible. Otherwise it might be not visible due to command visibility settings.
                    // And if it is not visible due to command visibility on the graph page settings, it will always be visible when enabling graph page.
                    if (cursor.Visible)
                    {
                        cursor.Visible = false;
                        _dataCursorsTempHidden.Add(cursor);
                    }
                }
                // Cursors in the visible list that were already not Visible are dropped from
                // tracking rather than parked as temp hidden.
                _dataCursorsVisible.Clear();
            }
            else if (_dataCursorsTempHidden.Count > 0)
            {
                // SHOW ALL HIDDEN
                foreach (PlotDataCursorChannel cursor in _dataCursorsTempHidden)
                {
                    cursor.Visible = true;
                    _dataCursorsVisible.Add(cursor);
                }
                _dataCursorsTempHidden.Clear();
            }
            else if (_dataCursors.Count > 0)
            {
                //SHOW FIRST CURSOR
                var firstCursor = _dataCursors[0];
                // Picks the first cursor whose channel is visible; if none is, the first cursor
                // overall is shown.
                foreach (var cursor in _dataCursors)
                {
                    if (cursor.Channel.Visible)
                    {
                        firstCursor = cursor;
                        break;
                    }
                }
                firstCursor.Visible = true;
                _dataCursorsVisible.Add(firstCursor);

            }
            else
            {
                // NO CURSORS EXIST
                MessageBox.Show("Configure signals first to be able to show datacursors.", "Could not show datacursors", MessageBoxButtons.OKCancel, MessageBoxIcon.Warning);
            }
        }

        public void ShowHideDatacursor(DataGridViewSelectedRowCollection selectedItems)
        {
            // Rows are matched to cursors by formatting each row's Tag with the view state, so a
            // Tag of "S1" matches cursor "S1.Multi".
            foreach (DataGridViewRow row in selectedItems)
            {
                foreach (var cursor in _dataCursors)
                {
                    if (String.Format("{0}.{1}", row.Tag, _componentViewState) == cursor.Name)
                    {
                        // Toggles each matched cursor; it is only shown when its channel is
                        // visible, and hiding it also drops it from both toggle lists.
                        if (cursor.Visible)
                        {
                            cursor.Visible = false;
                            _dataCursorsVisible.Remove(cursor);
                            _dataCursorsTempHidden.Remove(cursor);
                        }
                        else if (cursor.Channel.Visible)
                        {
                            cursor.Visible = true;
                            _dataCursorsVisible.Add(cursor);
                        }
                    }
                }
            }
        }

        public void ResetAllDatacursors()
        {
            // Emptying both lists means the next ShowHideAllDatacursors falls to its
            // show-one-cursor branch.
            _dataCursorsTempHidden.Clear();
            _dataCursorsVisible.Clear();
            
            foreach (var cursor in _dataCursors)
            {
                cursor.Style = PlotDataCursorMultipleStyle.DifferenceXY;
                // Each cursor restarts with its first pointer at 0.5, hidden.
                cursor.Pointer1.Position = 0.5;
                cursor.Visible = false;
            }
        }

        public void AddDataCursorToVisibleList(PlotDataCursorChannel cursor)
        {
            // No duplicate check; adding a cursor already listed puts it in twice.
            _dataCursorsVisible.Add(cursor);
        }

        public void ResumeTracking()
        {
            // Turns x-axis tracking back on; PauseTracking switches it off.
            _xAxis.Tracking.Enabled = true;
        }

        public void PauseTracking()
        {
            _xAxis.Tracking.Enabled = false;
        }

        public bool GetTracking()
        {
            return _xAxis.Tracking.Enabled;
        }
        public void ResetXAxis()
        {
            // Puts the x axis back to start at 0 with the default span.
            _xAxis.Min = 0;
            _xAxis.Span = GraphComponentPropertySetter.DEFAULT_X_AXIS_SPAN;
        }

        public void UpdateDecimalAmountOnAxis()
        {
            // Refreshes how many decimals the x axis shows, using the shared setter.
            GraphComponentPropertySetter.UpdateDecimalsOnAxis(_xAxis);
        }
    }
}
