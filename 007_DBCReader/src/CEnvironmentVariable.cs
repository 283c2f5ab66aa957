/*
 * Holds one environment variable from a DBC EV_ statement: its name, its unit, range and initial
 * value as text, its type and access, and a table mapping integer values to descriptions.
 * CDBCReader creates it with the eight-argument constructor. Later ENVVAR_DATA_ lines then set its
 * type and length, and VAL_ lines fill its value table.
 */
using System;
using System.Collections.Generic;

namespace DBCReader
{
    public class CEnvironmentVariable
    {
        int _lenghtByte;
        /// <summary>
        /// The byte count for Data variables; it stays 0 for the other types unless set.
        /// </summary>
        public int LenghtByte
        {
            get { return _lenghtByte; }
            set { _lenghtByte = value; }
        }
        private EAccess _accessType;
        public EAccess AccessType
        {
            get { return _accessType; }
            set { _accessType = value; }
        }
        private EEnvironmentVariableType _variableType;
        public EEnvironmentVariableType VariableType
        {
            get { return _variableType; }
            set { _variableType = value; }
        }
        /// <summary>
        /// SortedList keys must be unique, so adding a value already present throws
        /// ArgumentException.
        /// </summary>
        SortedList<int, String> _valueTable = new SortedList<int, string>();

        public SortedList<int, String> ValueTable
        {
            get { return _valueTable; }
            set { _valueTable = value; }
        }
        string _initial;
        string _max;
        string _min;
        string _unit;
        string _name;
        /// <summary>
        /// No constructor sets it, so it stays null until assigned.
        /// </summary>
        string _comment;
        public string InitialValue
        {
            get { return _initial; }
            set { _initial = value; }
        }
        public string Max
        {
            get { return _max; }
            set { _max = value; }
        }
        public string Min
        {
            get { return _min; }
            set { _min = value; }
        }
        public string Unit
        {
            get { return _unit; }
            set { _unit = value; }
        }
        public string Name
        {
            get { return _name; }
            set { _name = value; }
        }
        public string Comment
        {
            get { return _comment; }
            set { _comment = value; }
        }
        /// <summary>
        /// Stores the given table reference itself, so later changes made through either reference
        /// are shared.
        /// </summary>
        public CEnvironmentVariable(String name, String unit, String min, String max, String initial, EEnvironmentVariableType variableType, EAccess accessType, int lenghtByte, SortedList<int, String> valueTable)

        {
            _name = name;
            _unit = unit;
            _min = min;
            _max = max;
            _initial = initial;
            _variableType = variableType;
            _accessType = accessType;
            _lenghtByte = lenghtByte;
            _valueTable = valueTable;
        }
        /// <summary>
        /// Keeps the empty table created with the field, ready to receive VAL_ entries.
        /// </summary>
        public CEnvironmentVariable(String name, String unit, String min, String max, String initial, EEnvironmentVariableType variableType, EAccess accessType, int lenghtByte)

        {
            _name = name;
            _unit = unit;
            _min = min;
            _max = max;
            _initial = initial;
            _variableType = variableType;
            _accessType = accessType;
            _lenghtByte = lenghtByte;
        }

    }
    public enum EEnvironmentVariableType
    {
        Integer,
        Float,
        String,
        Data
    }
    /// <summary>
    /// GetParamFromEv assigns these by explicit comparison of the low two bits, 0 to 3, in this
    /// same order, not by casting.
    /// </summary>
    public enum EAccess
    {
        unrestricted,
        Read,
        Write,
        ReadWrite
    }
}
