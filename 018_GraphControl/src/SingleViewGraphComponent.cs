/*
 * Builds and manages one plot view for a single binding name: a data view with a shared x-axis and
 * base y-axis, plus a y-axis, trace channel and data cursor for each signal, kept in a dictionary
 * keyed by signal identifier. The constructor must run first. AddSignalComponent then registers a
 * signal, and later calls (value adds, visibility, dock order, gridlines, removal) look it up by
 * the same identifier, so an unknown identifier throws KeyNotFoundException. Per-signal elements
 * share the name "{identifier}.{view state}", which links a channel to its y-axis and lets Clear
 * and ShowHideDatacursor find elements again. Three cursor lists track which cursors the show/hide
 * cycle has shown or hidden.
 */
using CanCommon;
using DBCReader;
using Iocomp.Classes;
using Iocomp.Instrumentation.Plotting;
using Iocomp.Types;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace GraphControl
{
    public class SingleViewGraphComponent
    {
        /// <summary>
        /// Plot that owns every axis, channel, data view and cursor created here; elements are
        /// added to and removed from its collections.
        /// </summary>
        private Plot _plot;

        private string _uniqueBindingName;//aka. the messageUniqueIdentifier

        /// <summary>
        /// Data view, x-axis and base y-axis all take the binding name, and the axes dock to the
        /// data view by that name.
        /// </summary>
        private PlotDataView _dataView { get; set; }
        private PlotXAxis _xAxis { get; set; }
        private PlotYAxis _yAxis { get; set; }

        /// <summary>
        /// Every cursor of a registered signal, in the order the signals were added; this order
        /// sets the hint offsets and the fallback cursor in ShowHideAllDatacursors.
        /// </summary>
        private List<PlotDataCursorChannel> _dataCursors { get; set; }
        /// <summary>
        /// Cursors hidden by ShowHideAllDatacursors, kept so the next call can show them again.
        /// </summary>
        private List<PlotDataCursorChannel> _dataCursorsTempHidden { get; set; }
        /// <summary>
        /// Cursors currently shown through the toggle methods; a non-empty list makes the next
        /// ShowHideAllDatacursors call hide everything.
        /// </summary>
        private List<PlotDataCursorChannel> _dataCursorsVisible { get; set; }
        /// <summary>
        /// Groups the three plot elements created for one signal so that they can be updated or
        /// removed together.
        /// </summary>
        private struct SignalComponent
        {
            public PlotYAxis YAxis { get; set; }
            public PlotChannelTrace Channel { get; set; }
            public PlotDataCursorChannel Cursor { get; set; }
        }
        //Results in militiple curves of plotted messages
        private Dictionary<string, SignalComponent> _signalComponents { get; set; }

        /// <summary>
        /// View state whose text forms the suffix of every per-signal element name and is passed to
        /// each property setter.
        /// </summary>
        private PlotControl.ViewState _componentViewState;

        /// <summary>
        /// Initializes a message component and adds basic components such as dataview, two axes and datacursors
        /// required for this particular multi-axis view.
        /// </summary>
        public SingleViewGraphComponent(Plot plot, string uniqueBindingName)
        {
            _signalComponents = new Dictionary<string, SignalComponent>();
            _plot = plot;

            _uniqueBindingName = uniqueBindingName;

            #region Required components
            #region Dataview
            _dataView = new PlotDataView();
            _dataView.Name = _uniqueBindingName;
            _dataView.UserCanEdit = false;
            // Adding the data view before the axes lets their DockDataViewName refer to an element
            // already in the plot.
            _plot.DataViews.Add(_dataView);
            #endregion

            #region X-axis
            _xAxis = new PlotXAxis();
            _xAxis.Name = _uniqueBindingName;
            _xAxis.UserCanEdit = false;
            _xAxis.DockDataViewName = _uniqueBindingName;
            _plot.XAxes.Add(_xAxis);
            #endregion

            #region Y-axis
            _yAxis = new PlotYAxis();
            _yAxis.Name = _uniqueBindingName;
            _yAxis.UserCanEdit = false;
            _yAxis.DockDataViewName = _uniqueBindingName;
            _plot.YAxes.Add(_yAxis);
            #endregion

            #region DataCursors
            _dataCursors = new List<PlotDataCursorChannel>();
            _dataCursorsTempHidden = new List<PlotDataCursorChannel>();
            _dataCursorsVisible = new List<PlotDataCursorChannel>();
            #endregion
            #endregion

            // Only the data view and x-axis get styled here; each signal's y-axis, channel and
            // cursor are styled in UpdateSignalComponentProperties.
            GraphComponentPropertySetter.SetDataViewProperties(_dataView, _componentViewState);
            GraphComponentPropertySetter.SetXAxisProperties(_xAxis, _componentViewState);
        }

        #region Add Components
        /// <summary>
        /// Initializes a signal component and adds it to the dataview. Add a y-axis, a channel (a signal) and a datacursor, which
        /// is used simply to show signal values. Doesn't draw the signal yet.
        /// </summary>
        public void AddSignalComponent(DBCSignal signal, MouseEventHandler yaxis_click = null, MouseEventHandler datacursor_click = null)
        {
            #region Initialize signal components
            SignalComponent sc = new SignalComponent();
            #region Add y-axis
            sc.YAxis = new PlotYAxis();
            // The y-axis, channel and cursor all get this same name, and later code relies on it:
            // the channel finds its axis by it, and Clear and ShowHideDatacursor rebuild it from
            // the identifier.
            sc.YAxis.Name = $"{signal.SignalUniqueIdentifier}.{_componentViewState.ToString()}";
            sc.YAxis.UserCanEdit = false;
            sc.YAxis.DockDataViewName = _uniqueBindingName;
            sc.YAxis.Click += yaxis_click;
            _plot.YAxes.Add(sc.YAxis);
            #endregion

            #region Add channel (trace)
            sc.Channel = new PlotChannelTrace();
            sc.Channel.Name = $"{signal.SignalUniqueIdentifier}.{_componentViewState.ToString()}";
            sc.Channel.UserCanEdit = false;
            // Binds the trace to the signal's own y-axis by name, while all traces share the one
            // x-axis named after the binding.
            sc.Channel.YAxisName = $"{signal.SignalUniqueIdentifier}.{_componentViewState.ToString()}";
            sc.Channel.XAxisName = _uniqueBindingName;
            _plot.Channels.Add(sc.Channel);
            #endregion

            #region Add Datacursor
            sc.Cursor = new PlotDataCursorChannel();
            sc.Cursor.Name = $"{signal.SignalUniqueIdentifier}.{_componentViewState.ToString()}";
            sc.Cursor.Style = PlotDataCursorMultipleStyle.RectangleFilled;
            // The same handler serves both mouse buttons, so callers tell them apart from the
            // event arguments.
            sc.Cursor.MouseRight += datacursor_click;
            sc.Cursor.MouseLeft += datacursor_click;
            _plot.DataCursors.Add(sc.Cursor);
            // Each added cursor moves its hint by 0.025; for example the first cursor sits at 0.1
            // and the third, added when Count is 2, at 0.15.
            sc.Cursor.Hint.Position = 0.1 + _dataCursors.Count * 0.025; //hint position used to have multiple non-overlapping datacursors
            _dataCursors.Add(sc.Cursor); 
            #endregion

            // The identifier must be new, because Dictionary.Add throws ArgumentException on a
            // duplicate key.
            _signalComponents.Add(signal.SignalUniqueIdentifier, sc);
            #endregion

            // Runs after the dictionary entry exists, because the update looks up the elements by
            // identifier.
            UpdateSignalComponentProperties(signal);
        }
        #endregion

        public void UpdateSignalComponentProperties(DBCSignal signal)
        {
            #region Configure chart elements
            // Re-applies the signal's settings to its existing y-axis, channel and cursor; the
            // cursor setter also gets the y-axis, so the axis is styled first.
            GraphComponentPropertySetter.SetYAxisProperties(_signalComponents[signal.SignalUniqueIdentifier].YAxis, _componentViewState, signal);
            GraphComponentPropertySetter.SetChannelProperties(_signalComponents[signal.SignalUniqueIdentifier].Channel, _componentViewState, signal);
            GraphComponentPropertySetter.SetDataCursorProperties(_signalComponents[signal.SignalUniqueIdentifier].Cursor, _signalComponents[signal.SignalUniqueIdentifier].YAxis, _componentViewState);
            #endregion
        }

        #region Remove components
        public void RemoveSignalComponent(string signalUniqueIdentifier)
        {
            // Detaches the three elements from the plot and then from every cursor list, so that
            // no toggle method can reach a removed cursor.
            _plot.Channels.Remove(_signalComponents[signalUniqueIdentifier].Channel);
            _plot.YAxes.Remove(_signalComponents[signalUniqueIdentifier].YAxis);
            _plot.DataCursors.Remove(_signalComponents[signalUniqueIdentifier].Cursor);
            
            _dataCursorsTempHidden.Remove(_signalComponents[signalUniqueIdentifier].Cursor);
            _dataCursorsVisible.Remove(_signalComponents[signalUniqueIdentifier].Cursor);
            _dataCursors.Remove(_signalComponents[signalUniqueIdentifier].Cursor);

            // Dictionary entry goes last because each line above reads the elements through it.
            _signalComponents.Remove(signalUniqueIdentifier);
        }
        #endregion

        public void SetVisibility(bool isComponentVisible, List<DBCSignal> signalList = null)
        {
            // Hides or shows the whole data view; the per-signal flags below are also combined
            // with this value.
            _dataView.Visible = isComponentVisible;

            // With no signal list, only the base y-axis is hidden and per-signal elements keep
            // their current visibility.
            if (signalList == null)//no single component inclue in multi mode, hide axis
            {
                _plot.YAxes[_uniqueBindingName].Visible = false;
                return;
            }

            #region Set visibility for each message
            // Despite its name, this ends true when at least one signal both is visible and has
            // its y-axis enabled.
            var allYaxessHidden = false;
            foreach (var signal in signalList)
            {
                //Set visibility for axis, channel and datacursor correctly
                _signalComponents[signal.SignalUniqueIdentifier].YAxis.Visible = signal.VisibleInSingleGraphView && signal.YAxisEnabledSingleGraphView && isComponentVisible;
                _signalComponents[signal.SignalUniqueIdentifier].Channel.Visible = signal.VisibleInSingleGraphView && isComponentVisible ;
                // A signal hidden from this view also loses its cursor from both toggle lists, so
                // that ShowHideAllDatacursors cannot show it again.
                if(signal.VisibleInSingleGraphView == false)
                {
                    var cursor = _signalComponents[signal.SignalUniqueIdentifier].Cursor;
                    cursor.Visible = false;
                    _dataCursorsTempHidden.Remove(cursor);
                    _dataCursorsVisible.Remove(cursor);
                }
                if (signal.YAxisEnabledSingleGraphView && signal.VisibleInSingleGraphView)
                {
                    allYaxessHidden = true;
                }
            }
            #endregion
            // Only the x-axis is shared, so it follows the component flag alone.
            _xAxis.Visible = isComponentVisible;//not individual for messages

            //Check that atleast one axis is visible to display
            if (!allYaxessHidden)
                _plot.YAxes[_uniqueBindingName].Visible = true;
            else
                _plot.YAxes[_uniqueBindingName].Visible = false;
        }

        /// <summary>
        /// Sets the dockorders to correspond to the signal's selected position in the data grid view.
        /// </summary>
        public void SetSignalComponentDockOrders(List<DBCSignal> signalList)
        {
            // Sorting by short name followed by identifier keeps signals with equal short names
            // distinct; a pair that repeats makes Add throw ArgumentException.
            SortedList<string, string> sortedNames = new SortedList<string, string>();
            foreach (var signal in signalList)
            {
                sortedNames.Add($"{signal.SignalShortName}{signal.SignalUniqueIdentifier}", signal.SignalUniqueIdentifier);
            }
            int i = 0;
            int numMessages = sortedNames.Count;
            foreach (var id in sortedNames.Values)
            {
                // Sorted order maps to descending dock orders; for three signals sorted A, B, C,
                // these get 3, 2 and 1.
                _signalComponents[id].YAxis.DockOrder = numMessages - i;//bottom to top
                i++;
            }
        }
        /// <summary>
        /// Set the gridlines of plot in a manner so that no gridlines overlap between messages. Using dockorder to determine
        /// which one should draw the gridlines.
        /// </summary>
        public void SetYAxisGridlines()
        {
            // Starts at 100, so with no visible y-axis the minimum stays 100, and only axes with
            // DockOrder exactly 100 get gridlines.
            var smallestDockOrder = 100;
            foreach (var message in _signalComponents.Values)
            {
                if (message.YAxis.Visible && message.YAxis.DockOrder < smallestDockOrder)
                {
                    smallestDockOrder = message.YAxis.DockOrder;
                }
            }
            foreach (var message in _signalComponents.Values)
            {
                // Compares dock order only and not visibility, so every axis, hidden or not, that
                // shares the smallest order gets default gridlines.
                if (message.YAxis.DockOrder == smallestDockOrder)//only one YAxis can hae gridlines in the view
                {
                    GraphComponentPropertySetter.SetSingleViewYAxisGridlines(message.YAxis, GraphComponentPropertySetter.GridlineVisibility.Default);
                }
                else
                {
                    GraphComponentPropertySetter.SetSingleViewYAxisGridlines(message.YAxis, GraphComponentPropertySetter.GridlineVisibility.Hidden);
                }
            }
        }

        #region Operational methods
        /// <summary>
        /// Adds the signal's and its values x and y values into the component.
        /// </summary>
        /// <param name="signalUniqueIdentifier">Signal to modify</param>
        /// <param name="signalX">Message's x value</param>
        /// <param name="signalY">Signal's value</param>
        public bool AddSignalValue(string signalUniqueIdentifier, double signalX, double signalY)
        {
            // A sample at x 0.0 is dropped and reported by returning false.
            if (signalX != 0.0)
            {
                try
                {
                    // Dictionary lookup sits inside the try, so an unknown identifier is caught
                    // here along with plotting errors.
                    _signalComponents[signalUniqueIdentifier].Channel.AddXY(signalX, signalY);
                }
                catch (Exception)
                {
                    Console.WriteLine("Graphing error: could not add message to graph.");
                }
                // Returns true for every non-zero x, even when the point was not added because of
                // an exception.
                return true;
            }
            return false;
        }

        /// <summary>
        /// Returns the last plotted message's latest signal value.
        /// </summary>
        /// <returns>Signal's floating point value</returns>
        public double GetLastValue(string signalUniqueIdentifier)
        {
            // These getters read the channel's own statistics, so they reflect whatever data the
            // channel now holds and are reset by ClearData.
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
        #endregion



        #region Getters for all necessary variables
        public List<string> GetSignalComponentUniqueIdentifiers()
        {
            return _signalComponents.Keys.ToList();
        }
        public List<PlotYAxis> GetSignalComponentYAxes()
        {
            var yaxes = new List<PlotYAxis>();
            // Order follows the dictionary's enumeration of its values, not the dock order.
            foreach(var sc in _signalComponents.Values.ToList())
            {
                yaxes.Add(sc.YAxis);
            }
            return yaxes;
        }
        public PlotXAxis GetXAxis()
        {
            return _xAxis;
        }
        #endregion

        #region Reset methods
        public void Clear()
        {
            // Iterates a copy because RemoveSignalComponent removes entries from the dictionary
            // during the loop.
            var _signalComponentsCopy = new List<SignalComponent>(_signalComponents.Values);
            foreach (var sc in _signalComponentsCopy)
            {
                // Strips the ".{view state}" suffix from the channel name to recover the
                // identifier used as the dictionary key.
                RemoveSignalComponent(sc.Channel.Name.Replace($".{_componentViewState.ToString()}", ""));
            }
            // All cursors are already gone from the lists after removal; the calls that follow
            // only make sure every list and the dictionary end empty.
            _dataCursors.Clear();
            ResetAllDatacursors();
            _signalComponents.Clear();
        }
        public void ClearData()
        {
            // Clears data on the whole shared plot, which also covers channels that this component
            // does not own.
            _plot.ClearAllData();
        }
        #endregion
        #region Helpers

        #region Datacursor methods
        /// <summary>
        /// Shows or hides all datacursors, going through all possibilities
        /// </summary>
        public void ShowHideAllDatacursors()
        {
            //if cursors are shown, hide them
            if (_dataCursorsVisible.Count > 0)
            {
                // Only cursors still visible go to the hidden list, so the re-show step does not
                // bring back cursors that were hidden some other way.
                foreach (var cursor in _dataCursorsVisible)
                {
                    if (cursor.Visible)//hide all
                    {
                        cursor.Visible = false;
                        _dataCursorsTempHidden.Add(cursor);
                    }
                }
                _dataCursorsVisible.Clear();
            }
            //if cursors are hidden, then unhide the visible ones
            else if (_dataCursorsTempHidden.Count > 0)
            {
                foreach (var cursor in _dataCursorsTempHidden)
                {
                    cursor.Visible = true;
                    _dataCursorsVisible.Add(cursor);
                }
                _dataCursorsTempHidden.Clear();
            }
            //if no cursors shown
            else if(_dataCursors.Count != 0)
            {
                // Falls back to the first cursor when no channel is visible, so one cursor is
                // always shown once any signal exists.
                var cursorToShow = _dataCursors[0];
                foreach(var cursor in _dataCursors)
                {
                    if(cursor.Channel.Visible)//show the first cursor that has its channel shown.
                    {
                        cursorToShow = cursor;
                        break;
                    }
                }
                cursorToShow.Visible = true;
                _dataCursorsVisible.Add(cursorToShow);
            }
            else
            {
                // Reached only when no signal has been added, since each added signal adds one
                // cursor.
                MessageBox.Show("Configure signals first to be able to show datacursors.", "Could not show datacursors", MessageBoxButtons.OKCancel, MessageBoxIcon.Exclamation);
            }
        }

        /// <summary>
        /// Given selected rows in datagrid view, shows their datacursors
        /// </summary>
        /// <param name="selectedItems">Rowcollection from datagridview</param>
        public void ShowHideDatacursor(DataGridViewSelectedRowCollection selectedItems)
        {
            foreach (DataGridViewRow dr in selectedItems)
            {
                foreach (var cursor in _dataCursors)
                {
                    // Row Tag is expected to hold the signal identifier; adding the view-state
                    // suffix rebuilds the cursor's name.
                    if ($"{dr.Tag}.{_componentViewState.ToString()}" == cursor.Name)
                    {
                        if (cursor.Visible)
                        {
                            cursor.Visible = false;
                            _dataCursorsVisible.Remove(cursor);
                            _dataCursorsTempHidden.Remove(cursor);
                        }
                        else if (cursor.Channel.Visible)//show only if the cursor's channel is shown
                        {
                            cursor.Visible = true;
                            _dataCursorsVisible.Add(cursor);
                        }
                    }
                }
            }
        }

        /// <summary>
        /// Returns every cursor to its starting style and pointer position, hides it, and clears
        /// the toggle lists, so the next ShowHideAllDatacursors call falls through to its
        /// single-cursor branch.
        /// </summary>
        public void ResetAllDatacursors()
        {
            _dataCursorsTempHidden.Clear();
            _dataCursorsVisible.Clear();
            foreach (var cursor in _dataCursors)
            {
                cursor.Style = PlotDataCursorMultipleStyle.RectangleFilled;
                cursor.Pointer1.Position = 0.5;
                cursor.Visible = false;
            }
        }
        /// <summary>
        /// Adds those cursors that user shows on the plot. Allows user to hide those shown with the 
        /// showhidedatacursors button. Used when using mouse right click to show/hide datacursors
        /// </summary>
        public void AddDataCursorToVisibleList(PlotDataCursorChannel cursor)
        {
            // This does not check for duplicates, so adding a cursor that is already visible
            // leaves two entries, and both are hidden on the next toggle.
            _dataCursorsVisible.Add(cursor);
        }
        #endregion

        #region Plot method workarounds
        /// <summary>
        /// Tracking is switched only on the x-axis; the y-axes are not changed by these methods.
        /// </summary>
        public void ResumeTracking()
        {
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
            // Puts the x-axis back at 0 with the default span, matching the starting range from
            // the property setter.
            _xAxis.Min = 0.0;
            _xAxis.Span = GraphComponentPropertySetter.DEFAULT_X_AXIS_SPAN;
        }
        /// <summary>
        /// Used to update the decimals whenever x axis's unit changes.
        /// </summary>
        public void UpdateDecimalAmountOnAxis()
        {
            // Should be called after the x-axis unit changes so that the labels get the matching
            // number of decimals.
            GraphComponentPropertySetter.UpdateDecimalsOnAxis(_xAxis);
        }
        #endregion
    }
    #endregion
}
