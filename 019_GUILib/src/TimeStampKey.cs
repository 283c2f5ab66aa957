using System;

namespace GUILib
{
    /// <summary>
    /// Sort key for the time column: by time stamp, error frames first within one time, then ID,
    /// channel and direction.
    /// </summary>
    public class TimeStampKey : IComparable
    {
        uint _id_32bit;
        int _chn;
        double _time;
        bool _dirIsTx;
        bool _isErrorFrame;

        public TimeStampKey()
        {
        }

        public TimeStampKey(bool isErrorFrame, uint id_32bit, int chn, double time, bool dirIsTx)
        {
            this._isErrorFrame = isErrorFrame;
            this._id_32bit = id_32bit;
            this._chn = chn;
            this._time = time;
            this._dirIsTx = dirIsTx;
        }

        public int CompareTo(object obj)
        {
            TimeStampKey pCmpKey = (TimeStampKey)obj;

            int retVal = _time.CompareTo(pCmpKey._time);
            if (retVal == 0)
            {
                retVal = -_isErrorFrame.CompareTo(pCmpKey._isErrorFrame);
            }
            if (retVal == 0)
            {
                retVal = _id_32bit.CompareTo(pCmpKey._id_32bit);
            }
            if (retVal == 0)
            {
                retVal = _chn.CompareTo(pCmpKey._chn);
            }
            if (retVal == 0)
            {
                retVal = _dirIsTx.CompareTo(pCmpKey._dirIsTx);
            }
            return retVal;
        }
    }
}
