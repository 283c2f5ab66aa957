/*
 * Parses the sample DBC and checks that messages, signal layout, attributes, comments, value
 * tables and multiplexing come through as objects. Each test gets a fresh reader from ReadSample.
 * One test appends a value table for a message the file does not define and checks that the read
 * still succeeds with nothing lost.
 */
using System.Globalization;
using System.IO;
using DBCReader;
using Xunit;

namespace CanData.Tests
{
    public class DbcReaderTests
    {
        /// <summary>
        /// The data presenter tests share this helper. Each call parses the file again into a new
        /// reader, with the path taken relative to the test working directory. The test fails if
        /// ReadFile returns false.
        /// </summary>
        internal static CDBCReader ReadSample()
        {
            var reader = new CDBCReader();
            Assert.True(reader.ReadFile(Path.Combine("Data", "sample.dbc")));
            return reader;
        }

        [Fact]
        public void ReadsMessagesSignalsTablesAndComments()
        {
            CDBCReader reader = ReadSample();

            Assert.Equal(3, reader.getMessageCount());
            Assert.Equal("J1939", reader.GetAttribute("ProtocolType"));

            CCanMessageObject engine = reader.getMessageWithId(256);
            Assert.Equal("EngineData", engine.STRMESSAGE);
            Assert.Equal("ECU1", engine.STRSENDINGNODE);
            Assert.Equal(8u, engine.Dlc);
            Assert.Equal("Engine state broadcast", engine.STRCOMMENT);
            // Signals keep the order in which they appear in the file.
            Assert.Equal(new[] { "EngineSpeed", "CoolantTemp", "GearState" },
                         engine.SIGNALOBJLIST.ConvertAll(s => s.strSignalName).ToArray());

            CSignalObject speed = engine.getSignalObject("EngineSpeed");
            Assert.Equal(1, speed.iFormat);          // Intel
            Assert.Equal(1, speed.DataType);         // unsigned
            Assert.Equal(16, speed.iLength);
            Assert.Equal(0.25, speed.dFactor);
            Assert.Equal("rpm", speed.strUnit);
            Assert.Equal("Crankshaft speed", speed.strSignalComment);

            CSignalObject coolant = engine.getSignalObject("CoolantTemp");
            Assert.Equal(0, coolant.DataType);       // signed
            // Offset -40 is what turns raw 0x64 into 60 degC in the presenter tests.
            Assert.Equal(-40, coolant.dOffset);

            CSignalObject gear = engine.getSignalObject("GearState");
            Assert.Equal(4, gear.getSignalValueCount());
            // Raw value 3 is the key into the signal's value table.
            Assert.Equal("Drive", gear.SignalValueDesc[3]);

            CSignalObject pressure = reader.getMessageWithId(512).getSignalObject("Pressure");
            Assert.Equal(0, pressure.iFormat);       // Motorola
            Assert.Equal(7, pressure.iStartBit);
            // 409.5 equals 4095 × 0.1, which is the largest 12-bit raw value at the 0.1 factor.
            Assert.Equal(409.5, pressure.dMaximum);
        }

        [Fact]
        public void ValueTableOfAnUndefinedMessageIsSkipped()
        {
            string file = Path.Combine(Path.GetTempPath(), "undefined_value_table.dbc");
            // The appended VAL_ line names id 999, which defines no message. It must not fail the
            // read, add a message or disturb the existing tables.
            File.WriteAllText(file, File.ReadAllText(Path.Combine("Data", "sample.dbc")) +
                              "VAL_ 999 Lost 0 \"Off\" 1 \"On\" ;\n");
            var reader = new CDBCReader();

            Assert.True(reader.ReadFile(file));
            Assert.Equal(3, reader.getMessageCount());
            Assert.Equal("Drive", reader.getMessageWithId(256).getSignalObject("GearState").SignalValueDesc[3]);
        }

        [Fact]
        public void ReadsExtendedMultiplexedMessage()
        {
            // DBC writes extended ids with bit 31 set, and the reader accepts that form as the
            // lookup key. ICANID_29bit gives the id with that bit cleared: 0x98FF0010 becomes
            // 0x18FF0010.
            CCanMessageObject mux = ReadSample().getMessageWithId(0x98FF0010);

            Assert.True(mux.IsExtendedId);
            Assert.Equal(0x18FF0010u, mux.ICANID_29bit);
            CSignalObject selector = mux.getSignalObject("Selector");
            CSignalObject valueB = mux.getSignalObject("ValueB");
            Assert.True(selector.isMultiPlextor);
            Assert.True(valueB.isMultiplexed);
            Assert.Equal(2u, valueB.MultiplexorValue);
            // Assert.Same, not Equal, because the multiplexed signal must reference the selector
            // object itself.
            Assert.Same(selector, valueB.MultiplexorSignal);
        }
    }
}
