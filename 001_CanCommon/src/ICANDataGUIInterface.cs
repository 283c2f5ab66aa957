namespace CanCommon
{
    using System.Collections.Generic;
    using System.Windows.Forms;
    using CANLib;
    using ConfXMLFileDef;

    /// <summary>
    /// What the main window uses on each of its views (trace, data, send, graph, statistics,
    /// CANopen node scanner): frames and statistics in, frames and copy requests out, the view's
    /// menu, bus state and the project configuration.
    /// </summary>
    public interface ICANDataGUIInterface
    {
        /// <summary>
        /// A frame the view wants sent on the bus.
        /// </summary>
        event NewCanMsgDelegate NewCanFrameToSendEvent;
        event CopySignalsDelegate NewCopySignalsEvent;
        event RequireChipStateDelegate RequireChipStateEvent;

        void SendCANFrame(CanMessageData canMessage);
        void SendCANBusStatistic(CanBusStatisticInfo statisticInfo);

        /// <summary>
        /// The view's menu. The main window's menu bar shows it through GetMainMenuItem.
        /// </summary>
        MenuItem GetContextMenu();
        void SetMenuItemVisible(bool value);
        string GetStatusBarInfo();
        string getName();

        void SetCtrlOnOffBusState(bool isOnBus);
        void SetFDFormatindicator(bool[] setFDf);
        void SetAvailableChannels(string[] availableChannels);
        void SetPause(bool isPaused);
        void SetNumberBase(int value);
        void SetControlListHandle(ControlListDelegate getControlList);
        void SetCounter(StatisticCounter statisticCounter);

        void GetControlConfigurationToSave(ref cantrace_config conf);
        void SetLoadedConfigurationToControl(ref cantrace_config conf);

        bool IsContainingDBCSignalList();
        List<DBCSignal> GetDBCSignalList();
        void SetDBCSignalList(List<DBCSignal> signalList);

        void RefreshControlData();
        void ClearData();
        void KillAllSendingThreads();
    }
}
