/*
 * Turns a CAN frame's 29-bit identifier into a one-line text summary and looks up names for
 * numeric parameter identifiers. GetInterpretation pulls each field either with its own bit masks
 * or through a J1939ProtocolLayer helper. It prints every field in lowercase hexadecimal without
 * leading zeros, except the data page, which is decimal. The single instance is created when the
 * type is first used and loads the name table from spnlist.json, so that file must be readable
 * from the working directory.
 */
using CANLib;
using System;
using System.Collections.Generic;
using System.Text;
using System.IO;
using Newtonsoft.Json;

namespace J1939
{
	public class J1939Interpretation : IProtocolInterpretation
	{

		private J1939ProtocolLayer _layerHelper = new J1939ProtocolLayer();

		private static Dictionary<string, string> _spnNames;


		private static J1939Interpretation m_Instance = new J1939Interpretation();


		private J1939Interpretation()
		{
			// A missing or malformed file throws here, during static initialization, so the type
			// cannot be used at all.
			_spnNames = JsonConvert.DeserializeObject<Dictionary<string, string>>(File.ReadAllText("spnlist.json"));
		}

		public static J1939Interpretation GetInstance()
		{
			return m_Instance;
		}


		/// Public
		public string GetInterpretation(CanMessageData canData)
		{
			// For identifier 0x18FEF100 the summary reads PGN fef1, Src 0, Prio 6, DP 0, PDU form
			// fe, PDU spec f1.
			StringBuilder builder = new StringBuilder();

			builder.Append("PGN: ");
			builder.Append(GetPgn(canData));
			builder.Append(" Src: ");
			builder.Append(GetSrc(canData));
			builder.Append(" Prio: ");
			builder.Append(GetPrio(canData));
			builder.Append(" DP: ");
			builder.Append(GetDataPage(canData));
			builder.Append(" PDU form: ");
			builder.Append(GetPDUFormat(canData));
			builder.Append(" PDU spec: ");
			builder.Append(GetPDUSpecific(canData));


			return builder.ToString();
		}


		public string getSpnName(uint spn)
		{
			// Keys are the number zero-padded to at least four digits: 84 looks up "0084", while
			// 12345 looks up "12345".
			if (_spnNames.ContainsKey(spn.ToString("D4")))
			{
				return _spnNames[spn.ToString("D4")];
			}
			else
			{
				return "<n/a>";
			}
		}


		/// Private
		private string GetPrio(CanMessageData canData)
		{
			// Priority is bits 26-28; for 0x18FEF100 it is 6.
			return Convert.ToString((canData.CanId_32bit >> 26) & 0x7, 16);
		}

		private string GetSrc(CanMessageData canData)
		{
			return Convert.ToString(((canData.CanId_32bit) & 0xFF), 16);
		}

		private string GetPgn(CanMessageData canData)
		{
			return Convert.ToString(_layerHelper.GetPGN(canData.CanId_32bit), 16);
		}

		private string GetPDUFormat(CanMessageData canData)
		{
			return Convert.ToString(_layerHelper.GetPDUFormat(canData.CanId_32bit), 16);
		}

		private string GetPDUSpecific(CanMessageData canData)
		{
			return Convert.ToString(_layerHelper.GetPDUSpecific(canData.CanId_32bit), 16);
		}

		private string GetDataPage(CanMessageData canData)
		{
			return Convert.ToString(_layerHelper.GetDP(canData.CanId_32bit), 10);
		}

	}
}
