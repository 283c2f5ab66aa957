/*
 * Checks signal decoding and encoding against the sample DBC. Each test looks up a message by id
 * and wraps one of its signals in a presenter. It then compares the text rendered from an 8-byte
 * frame, or the bytes written back from text, with values worked by hand.
 */
using System.Globalization;
using DBCReader;
using NSDataPresenter;
using Xunit;

namespace CanData.Tests
{
    public class DataPresenterTests
    {
        /// <summary>
        /// Invariant culture keeps the decimal point a dot, so "123.4" matches under any machine
        /// locale.
        /// </summary>
        static readonly CultureInfo Inv = CultureInfo.InvariantCulture;
        // EngineSpeed raw 0x1F40 = 8000 -> 2000 rpm, CoolantTemp raw 0x64 -> 60 degC, GearState 3.
        static readonly byte[] EngineFrame = { 0x40, 0x1F, 0x64, 0x03, 0, 0, 0, 0 };

        [Fact]
        public void DecodesPhysicalRawAndSymbolicValues()
        {
            CCanMessageObject engine = DbcReaderTests.ReadSample().getMessageWithId(256);
            CSignalObject speed = engine.getSignalObject("EngineSpeed");

            // Intel order puts the low byte first: 0x40 + 0x1F*256 = 8000, and the factor 0.25
            // turns that into 2000.
            Assert.Equal("2000", new DataPresenterPhysical(speed).GetDataPresentated(EngineFrame, Inv));
            Assert.Equal("8000", new DataPresenterRawDecimal(speed).GetDataPresentated(EngineFrame, Inv));
            Assert.Equal("60", new DataPresenterPhysical(engine.getSignalObject("CoolantTemp")).GetDataPresentated(EngineFrame, Inv));
            // The symbolic presenter takes the signal on each call and maps raw 3 to its
            // value-table text.
            Assert.Equal("Drive", new DataPresenterSymbolic().GetDataPresentated(engine.getSignalObject("GearState"), EngineFrame, Inv));
        }

        [Fact]
        public void DecodesMotorolaAndSignExtends()
        {
            CCanMessageObject msg = DbcReaderTests.ReadSample().getMessageWithId(512);
            // Pressure raw 0x4D2 (1234) in bits 7..0 of byte 0 and 7..4 of byte 1; Offset 0xFE = -2.
            byte[] frame = { 0x4D, 0x20, 0xFE, 0, 0, 0, 0, 0 };

            // Twelve raw bits 0x4D2 = 1234 render as 123.4, which means a factor of 0.1.
            Assert.Equal("123.4", new DataPresenterPhysical(msg.getSignalObject("Pressure")).GetDataPresentated(frame, Inv));
            Assert.Equal("-2", new DataPresenterPhysical(msg.getSignalObject("Offset")).GetDataPresentated(frame, Inv));
        }

        [Fact]
        public void EncodesPhysicalValueAndKeepsNeighbours()
        {
            CCanMessageObject engine = DbcReaderTests.ReadSample().getMessageWithId(256);
            // The frame is cloned so that encoding leaves the shared static frame unchanged for
            // the other tests.
            byte[] frame = (byte[])EngineFrame.Clone();

            // With offset -40 and factor 1, -10 degC encodes as raw 30 = 0x1E. Only byte 2
            // changes; the speed and gear bytes keep their values.
            Assert.True(new DataPresenterPhysical(engine.getSignalObject("CoolantTemp")).GetCanData(ref frame, "-10", Inv));
            Assert.Equal(new byte[] { 0x40, 0x1F, 0x1E, 0x03, 0, 0, 0, 0 }, frame);

            CSignalObject pressure = DbcReaderTests.ReadSample().getMessageWithId(512).getSignalObject("Pressure");
            byte[] motorola = new byte[8];
            Assert.True(new DataPresenterPhysical(pressure).GetCanData(ref motorola, "123.4", Inv));
            Assert.Equal("123.4", new DataPresenterPhysical(pressure).GetDataPresentated(motorola, Inv));
        }
    }
}
