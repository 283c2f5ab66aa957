/*
 * Parses a DBC CAN database text file, line by line, into messages with their signals, network
 * nodes, environment variables and network-level attributes. ReadFile splits each line on spaces,
 * colons, quotes and semicolons and dispatches on the first token to one private handler per
 * keyword. Each handler picks its fields by fixed token positions. BO_ blocks must come before the
 * CM_, BA_, VAL_ and SIG_VALTYPE_ statements that refer to them, because those look messages up in
 * _canMessagesList by identifier and skip lines whose message is absent. In the same way, EV_ must
 * come before the ENVVAR_DATA_ and environment VAL_ lines that name it. Most handlers swallow
 * exceptions, so a malformed statement is usually skipped rather than ending the read.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.IO;
using System.Windows.Forms;

namespace DBCReader
{
    public class CDBCReader
    {
        /// <summary>
        /// Keyed by the raw identifier from the BO_ line and sorted ascending, so getMessageAtIndex
        /// walks the messages in identifier order.
        /// </summary>
        SortedList<uint, CCanMessageObject> _canMessagesList = new SortedList<uint, CCanMessageObject>();
        /// <summary>
        /// Only names declared by a network-level BA_DEF_ become keys; BA_DEF_DEF_ and BA_ then
        /// overwrite their empty value.
        /// </summary>
        SortedList<string, string> m_slAttributes = new SortedList<string, string>();
        SortedList<string, CSendingNode> _canNetWorkList = new SortedList<string, CSendingNode>();
        SortedList<string, CEnvironmentVariable> _envVariablesList = new SortedList<string, CEnvironmentVariable>();

        public bool ReadFile(string fileName)
        {
            int lineCount = 0;
            // Splitting on all four characters gives an empty token wherever two separators meet.
            // For example, "BO_ 100 Msg: 8 Node" gives BO_, 100, Msg, "", 8, Node, and the
            // handlers' fixed indexes rely on these empty slots.
            char[] SEPERATORCHARARRAY = { ' ', ':', '"', ';' };
            using (StreamReader fileReadStream = new StreamReader(fileName, Encoding.Default))
            {
                String readLine;
                // The line that ends a message block, kept to be read as the next statement.
                String pendingLine = null;
                // A line held back at the end of a BO_ block is consumed first; otherwise the next
                // line is read from the file.
                while ((readLine = pendingLine ?? fileReadStream.ReadLine()) != null)
                {
                    pendingLine = null;
                    lineCount++;
                    // The split is taken before any continuation lines are appended below, so
                    // readLineSplited covers only the first physical line while readLine may span
                    // several.
                    string[] readLineSplited = readLine.Split(SEPERATORCHARARRAY);

                    if (readLineSplited[0].Equals("EV_")||readLineSplited[0].Equals("CM_") || readLineSplited[0].Equals("BA_DEF_") || readLineSplited[0].Equals("BA_DEF_DEF_") || readLineSplited[0].Equals("BA_")|| readLineSplited[0].Equals("VAL_"))
                    {
                        int line_error_count = 0;
                        // A statement that can wrap is joined until a ';' appears, with nothing
                        // inserted between the pieces. After 21 added lines without one, including
                        // an unterminated statement at the end of the file, ReadFile returns false
                        // and keeps what it parsed so far.
                        while (!readLine.Contains(";"))
                        {
                            readLine += fileReadStream.ReadLine();
                            line_error_count++;
                            if (line_error_count > 20)
                            {
                                return false;
                            }
                        }
                    }
                    if (readLineSplited[0].Equals("BO_"))//message object
                    {
                        ArrayList LINESOFSIGNALSINMESSAGE = new ArrayList();
                        string[] strArraySignalObjects = new string[1] ;
                        // Reads the signal lines; the first line that is not a signal is
                        // dispatched next.
                        while ((readLine = fileReadStream.ReadLine()) != null && readLine.StartsWith(" SG_"))
                        {
                            lineCount++;
                            LINESOFSIGNALSINMESSAGE.Add(readLine);
                        }
                        // Hands the first non-signal line, or null at the end of the file, to the
                        // outer loop, so the line after a message block is not lost. When it is
                        // null, the outer loop calls ReadLine again, gets null again and ends.
                        pendingLine = readLine;
                        if(LINESOFSIGNALSINMESSAGE!=null)
                        {
                            strArraySignalObjects = new string[LINESOFSIGNALSINMESSAGE.Count];
                            for (int i = 0; i < LINESOFSIGNALSINMESSAGE.Count; i++)
                            {
                                strArraySignalObjects[i] = LINESOFSIGNALSINMESSAGE[i].ToString();
                            }
                        }
                        // The message is built only after all its signal lines are gathered,
                        // because getParamFromBo sorts the signals and links them as a set.
                        getParamFromBo(readLineSplited,strArraySignalObjects, lineCount);
                    }
                    else if (readLineSplited[0].Equals("VAL_"))
                    {
                        // Receives the joined line, because value pairs may span several physical
                        // lines; readLineSplited still covers only the first one.
                        getParamFromVal(fileName,readLine, readLineSplited, lineCount);
                    }
                    else if (readLineSplited[0].Equals("BU_"))// Network
                    {
                        // A repeated node name, from a second BU_ line or from a second file read
                        // without clearAll, throws ArgumentException out of ReadFile.
                        getParamFromBu(readLine);

                    }
                    else if (readLineSplited[0].Equals("CM_"))
                    {
                        getParamFromCm(readLine, lineCount);
                    }
                    else if (readLineSplited[0].Equals("SIG_VALTYPE_"))
                    {
                        getParamFromSigValtype(readLineSplited, lineCount);
                    }
                    else if (readLineSplited[0].Equals("BA_DEF_"))
                    {
                        getParamFromBaDef(readLineSplited, lineCount);
                    }
                    else if (readLineSplited[0].Equals("BA_"))
                    {
                        GetParamFromBa(readLineSplited, lineCount);
                    }
                    else if (readLineSplited[0].Equals("BA_DEF_DEF_"))
                    {
                        GetParamFromBaDefDef(readLineSplited, lineCount);
                    }
                    else if (readLineSplited[0].Equals("EV_"))
                    {
                        GetParamFromEv(fileName,readLineSplited, lineCount);
                    }
                    else if (readLineSplited[0].Equals("ENVVAR_DATA_"))
                    {
                        GetParamFromEnvVarData(fileName,readLineSplited, lineCount);
                    }
                }
            }

            return true;
        }

        /// <summary>
        /// A line such as "ENVVAR_DATA_ Buf: 4;" splits into ENVVAR_DATA_, Buf, "", 4, "", which
        /// puts the byte length at index 3. Only FormatException is caught, so a name with no
        /// earlier EV_ entry throws KeyNotFoundException out of ReadFile.
        /// </summary>
        private void GetParamFromEnvVarData(string fileName, string[] tempString, int lineCount)
        {
            try
            {
                _envVariablesList[(tempString[1].TrimEnd(':'))].VariableType = EEnvironmentVariableType.Data;
                _envVariablesList[(tempString[1].TrimEnd(':'))].LenghtByte = Convert.ToInt32(tempString[3].TrimEnd(';'));
            }
            catch (FormatException)
            {
            }
        }

        /// <summary>
        /// Builds an environment variable from a line such as EV_ Name: 0 [0|100] "unit" 0 1 NODE3
        /// X; whose tokens hold the type code at 3, the range at 4, the unit at 6, the initial
        /// value at 8 and the access node name at 10.
        /// </summary>
        private void GetParamFromEv(string fileName, string[] tempString, int lineCount)
        {

            string Name;
            string Unit;
            string Min;
            string Max;
            string Initial;
            EAccess AccessType;
            EEnvironmentVariableType VariableType;
            int LenghtByte;
            char[] charsToTrim = { '0', '1', '2', '3', '4', '5', '6', '7', '8', '9', '0' };

            try
            {


                // "[0|100]" loses its brackets and splits into "0" and "100"; both bounds are kept
                // as strings.
                string[] minMax = (tempString[4].TrimEnd(']')).TrimStart('[').Split('|');
                
                Name = tempString[1];
                Unit = tempString[6];
                Min = minMax[0];
                Max = minMax[1];
                Initial = tempString[8];
                // Set to 0 here; a later ENVVAR_DATA_ line supplies the real length.
                LenghtByte = 0;

                // Type code "1" gives Float. For any other code the type comes from the trailing
                // number of the access node name: above 3 gives String, and 3 or less gives
                // Integer.
                if (tempString[3] == "1")
                {
                    VariableType = EEnvironmentVariableType.Float;
                }
                else if ((Convert.ToUInt32(GetEndingString(tempString[10], charsToTrim)) > 3))
                {
                    VariableType = EEnvironmentVariableType.String;
                }
                else
                {
                    VariableType = EEnvironmentVariableType.Integer;
                }

                // The low two bits of that trailing number select the access. For "NODE8003" the
                // number is 8003, so the type is String, and 8003 & 3 = 3 gives ReadWrite.
                if ((Convert.ToUInt32(GetEndingString(tempString[10], charsToTrim)) & 3) == 0)
                {
                    AccessType = EAccess.unrestricted;
                }
                else if ((Convert.ToUInt32(GetEndingString(tempString[10], charsToTrim)) & 3) == 1)
                {
                    AccessType = EAccess.Read;
                }
                else if ((Convert.ToUInt32(GetEndingString(tempString[10], charsToTrim)) & 3) == 2)
                {
                    AccessType = EAccess.Write;
                }
                else
                {
                    AccessType = EAccess.ReadWrite;
                }

                // A second EV_ with the same name makes Add throw ArgumentException, which the
                // catch below turns into a silent skip.
                _envVariablesList.Add(Name, new CEnvironmentVariable(Name, Unit, Min, Max, Initial, VariableType, AccessType, LenghtByte));
            }
            catch (Exception e)
            {
                // A name with no trailing digits converts "" and raises FormatException, which
                // also skips the line. Any other exception, such as IndexOutOfRangeException from
                // a short line, leaves ReadFile.
                if (e is System.FormatException || e is System.ArgumentException)
                {
                    return;
                }
                throw;
            }
        }

        /// <summary>
        /// Returns the run of charsTrim characters at the end of p. "NODE12" trims to "NODE"
        /// (length 4), and Substring(4, 2) gives "12"; with no such run the result is "".
        /// </summary>
        public string GetEndingString(string p,char[] charsTrim)
        {
            string temp;
            temp = p.TrimEnd(charsTrim);
            return p.Substring(temp.Length, p.Length-temp.Length); 
        }

        /// <summary>
        /// Drops everything up to and including the first ':' and adds each non-empty
        /// space-separated name. "BU_: A  B" yields nodes A and B, and the empty token from the
        /// double space is skipped. Without a ':' IndexOf returns -1 and nothing is removed.
        /// </summary>
        private void getParamFromBu(string tempLine)
        {

            tempLine = tempLine.Remove(0, tempLine.IndexOf(':') + 1); ;
            string[] nodes = tempLine.Split(' ');
            for(int i = 0 ; i < nodes.Length;i++)
            {
                if (nodes[i] != "")
                {
                    _canNetWorkList.Add(nodes[i], new CSendingNode(nodes[i]));
                }
            }

        }

        /// <summary>
        /// A signal attribute line, BA_ "Attr" SG_ 100 Sig 5; splits into BA_, "", Attr, "", SG_,
        /// 100, Sig, 5, so index 4 names the object kind. The value goes into that signal's
        /// _Attributes; an unknown message or signal raises an exception that the empty catch
        /// swallows.
        /// </summary>
        private void GetParamFromBa(string[] param, int lineCount)
        {
            try
            {
                if (param[4] == "SG_")
                {

                    string strAttribute = param[2];
                    string strCanIdinDec = param[5];
                    string strSignalName = param[6];
                    string strAttributeValue = param[7];
                    _canMessagesList[(UInt32.Parse(strCanIdinDec))].getSignalObject( strSignalName)._Attributes[strAttribute] = strAttributeValue;
                }
                else
                {
                    // Other tokens ending in '_', such as BO_, BU_ and EV_, mark object-specific
                    // attributes, which are ignored. For a network attribute the value is at index
                    // 4 when unquoted (BA_ "Speed" 500; gives 500), or at 5 when quoted, because
                    // the opening quote leaves index 4 empty. Only names already declared by
                    // BA_DEF_ are updated.
                    if (!param[4].EndsWith("_")&&m_slAttributes.ContainsKey(param[2]))
                    {
                        m_slAttributes[param[2]] = param[4] != "" ? param[4] : param[5];
                    }
                }
            }
            catch(Exception)
            {
            }
        }
        /// <summary>
        /// The indexes assume two spaces after the keyword. BA_DEF_DEF_  "Attr" 0; splits into
        /// BA_DEF_DEF_, "", "", Attr, "", 0, which puts the name at 3 and a plain value at 5; a
        /// quoted value leaves index 5 empty and lands at 6.
        /// </summary>
        private void GetParamFromBaDefDef(string[] param, int lineCount)
        {
            try
            {
                if (m_slAttributes.ContainsKey(param[3]))
                {
                    m_slAttributes[param[3]] = param[5] != "" ? param[5] : param[6];
                }
            }
            catch(Exception)
            {
            }
        }
        /// <summary>
        /// The BO_ tokens hold the identifier at 1, the name at 2, the length at 4 and the sending
        /// node at 5. Any exception, including one thrown while parsing a signal line, discards the
        /// whole message.
        /// </summary>
        private void getParamFromBo(string[] param, string[] signalObjectLines, int lineCount)
        {
            try
            {
                CCanMessageObject objCanMessageObject = new CCanMessageObject(param[0], param[2], param[5], Convert.ToUInt32(param[1]), param[4]);

                if (signalObjectLines.Length > 0)
                {
                    foreach (string strSignalObjectLine in signalObjectLines)
                    {

                        CSignalObject objCSignalObject = getParamFromSg(strSignalObjectLine);
                        objCanMessageObject.addSignalObjects(objCSignalObject);

                    }


                    // Sorting uses CSignalObject.CompareTo, which orders the signals by start bit.
                    objCanMessageObject.SIGNALOBJLIST.Sort();
                }
                // Only the first multiplexor in start-bit order is linked, and every signal marked
                // multiplexed gets a reference to it.
                CSignalObject objCSignalObjectMplxr = getMultiplexor(objCanMessageObject);
                if (objCSignalObjectMplxr != null)
                {
                    setMultiplexor(objCanMessageObject, objCSignalObjectMplxr);
                }
                // Masking a UInt32 with 0xFFFFFFFF leaves it unchanged, so the key is the
                // identifier exactly as written in the file.
                UInt32 iCanId_32bit = ((objCanMessageObject.ICANID_32bit) & 0xFFFFFFFF);
                // A second BO_ with the same identifier makes Add throw; the catch below drops
                // that message and keeps the first.
                _canMessagesList.Add(iCanId_32bit, objCanMessageObject);

            }
            catch (Exception)
            {

            }


        }

        private void setMultiplexor(CCanMessageObject tempCanMessage, CSignalObject multiplexorSignal)
        {
            foreach (CSignalObject objCSignalObject1 in tempCanMessage.SIGNALOBJLIST)
            {
                if (objCSignalObject1.isMultiplexed)
                {
                    objCSignalObject1.MultiplexorSignal = multiplexorSignal;
                }
            }

        }

        /// <summary>
        /// Returns the first signal flagged as multiplexor, or null when the message has none.
        /// </summary>
        private CSignalObject getMultiplexor(CCanMessageObject tempCanMessage)
        {
            foreach (CSignalObject objCSignalObject in tempCanMessage.SIGNALOBJLIST)
            {
                if (objCSignalObject.isMultiPlextor)
                {
                    return objCSignalObject;
                }
            }
            return null;
        }

        /// <summary>
        /// A numeric second token marks a signal value table; anything else marks an environment
        /// variable table. For example, VAL_ 100 Sig 0 "Off" 1 "On" ; splits on quotes into "VAL_
        /// 100 Sig 0 ", "Off", " 1 ", "On", " ;".
        /// </summary>
        private void getParamFromVal(string fileName, string paramLine, string[] paramArray, int lineCount)
        {
            try
            {
                uint CanMessageId;
                // envaribale 
                if (!uint.TryParse(paramArray[1], out CanMessageId))
                {
                    // Two removals strip the keyword and the variable name, leaving for example 0
                    // "Off" 1 "On" ; which splits on quotes into alternating value and description
                    // pieces and ends with " ;".
                    paramLine = paramLine.Remove(0, paramLine.IndexOf(' ') + 1);
                    paramLine = paramLine.Remove(0, paramLine.IndexOf(' ') + 1);
                    char[] cSignalSperater = { '"' };
                    char[] cTrimParameter = { '"' , ' ' };
                    string[] nameValueArray = paramLine.Split(cSignalSperater);
                    int i = 0;
                    try
                    {
                        // Pairs are read until a piece contains ';'. The name must already exist
                        // from an EV_ line; an unknown name or a repeated value raises an
                        // exception that these catches do not handle, and it leaves ReadFile.
                        while (!nameValueArray[i].Contains(";"))
                        {
                            _envVariablesList[paramArray[1]].ValueTable.Add(Convert.ToInt32(nameValueArray[i].TrimStart(cTrimParameter).TrimEnd(cTrimParameter)), nameValueArray[1 + i].TrimStart(cTrimParameter).TrimEnd(cTrimParameter));
                            i+=2;
                        }
                       
                    }
                    catch (FormatException )
                    {
                    }
                    
                }
                else
                {
                    // The first value comes from token 3 of the split and its description from the
                    // first quoted piece. A negative value such as -1 overflows UInt32, and the
                    // outer catch skips the whole line.
                    uint signalValue = Convert.ToUInt32(paramArray[3]);
                    uint CanId = Convert.ToUInt32(paramArray[1]);

                    char[] cSignalSperater = { '"' };
                    string[] signalValueAndDescription = paramLine.Split(cSignalSperater);
                    string objectDescription = signalValueAndDescription[1];

                    // An unknown identifier makes IndexOfKey return -1, and the line is skipped.
                    if (_canMessagesList.IndexOfKey(CanId) < 0)
                    {
                        return;
                    }
                    _canMessagesList.Values[_canMessagesList.IndexOfKey(CanId)].addSignalObjectValues(signalValue, objectDescription,paramArray[2]);

                    // The remaining pairs start at piece 2. " 1 " parses to 1 because surrounding
                    // spaces are allowed, "On" is its text, and piece 4, " ;", ends the loop. If
                    // the line ends in a quote directly followed by ';', the last piece is ";" and
                    // fails to parse; the FormatException stops the loop and keeps the pairs
                    // already added.
                    int i2 = 2;
                    try
                    {
                        while (!signalValueAndDescription[i2].Equals(" ;"))
                        {
                            uint messageValue =  Convert.ToUInt32(signalValueAndDescription[i2]);
                            i2++;
                            string messaageDescription = signalValueAndDescription[i2];
                            i2++;
                            _canMessagesList.Values[_canMessagesList.IndexOfKey(CanId)].addSignalObjectValues(messageValue, messaageDescription,paramArray[2]);



                        }




                    }
                    catch (FormatException )
                    {
                    }


                }

            }


            catch (FormatException )
            {
            }
            catch (OverflowException )
            {
            }
         }

        private bool TryNumeric(string p)
        {
            int b = 10;
            bool bNumeric = true;
            try
            {
                if (p.StartsWith("0x"))
                    b = 16;
                Convert.ToUInt32(p, b);
            }
            catch (ArgumentException)
            {
                bNumeric = false;
            }
            catch (FormatException) // any issue of value holding 
            {

                bNumeric = false;
            }
            return bNumeric;
        }

        /// <summary>
        /// Splitting " SG_ Speed : 0|16@1+ (0.1,0) [0|8000] "rpm" Rx" on these separators gives "",
        /// SG_, Speed, ":", 0, 16, "1+", "", "0.1,0", "", "", 0, 8000 at indexes 0 to 12. A
        /// multiplexing marker ("M" or "m2") adds a token at index 3 ahead of the colon, and
        /// toincIndex shifts every later field by one.
        /// </summary>
        private CSignalObject getParamFromSg(string signalLine)
        {


            double dminimum = 0.0, dmaximum = 0.0, doffset = 0.0, dfactor = 0.0;
            char[] cQutationmarks = { '"' };
            string[] nameArray = signalLine.Split(cQutationmarks);
            char[] SEPERATORCHARARRAY = { ' ', '@', '|', '(', ')', '[', ']', '"' };

            bool isMultiplexed = false;
            bool isMultiPlextor = false;
            uint iMultPlexorValue = 0;
            int toincIndex = 0;// use for the presence of multiplexer


            string[] tempsigLong = signalLine.Split(SEPERATORCHARARRAY);
            if (tempsigLong[3] == "M") //(for isMultiPlextor)
            {
                isMultiPlextor = true;
                toincIndex = 1; // Multiplexordata value is extra in tempsiglong
            }
            else if (tempsigLong[3].StartsWith("m"))//(for isMultiplexed)
            {
                isMultiplexed = true;

                try
                {
                    // "m2" gives the value 2; a bare "m" leaves "" after the removal, and the
                    // caught FormatException keeps the value at 0.
                    iMultPlexorValue = Convert.ToUInt32((tempsigLong[3]).Remove(0, 1));
                }
                catch (FormatException )
                {
                }

                toincIndex = 1; //Multiplexordata value is extra 
            }

            string strSignalParamName = tempsigLong[2];//(for sName)

            int firstBit = Convert.ToInt32(tempsigLong[4 + toincIndex]);//(for iStartBit)
            int length = Convert.ToInt32(tempsigLong[5 + toincIndex]);//(for iLength)

            int byteOrder = 0;// MOTOROLA
            // Reads the digit before the sign: '1' gives 1, while '0' or any other character
            // leaves 0.
            if (tempsigLong[6 + toincIndex][0].Equals('0'))
            {
                byteOrder = 0; // Motorola
            }
            else if (tempsigLong[6 + toincIndex][0].Equals('1'))
            {
                byteOrder = 1; // INTEL
            }


            int dataType;// Signed
            // '-' gives 0 and '+' gives 1; a later SIG_VALTYPE_ line may replace this with 2 or 3.
            if (tempsigLong[6 + toincIndex][1] == '-')
            {
                dataType = 0;
            }
            else
            {
                dataType = 1;
            }
            char[] cFactor = { ',' };
            // "0.1,0" splits into the factor "0.1" and the offset "0".
            string[] tempSiglong_1 = tempsigLong[8 + toincIndex].Split(cFactor);
            // The finally block repeats the four conversions, so a value that fails to parse
            // throws again there and leaves this method, and getParamFromBo then discards the
            // message. InvariantCulture keeps '.' as the decimal separator whatever the system
            // locale.
            try
            {
                dminimum = Convert.ToDouble(tempsigLong[11 + toincIndex], System.Globalization.CultureInfo.InvariantCulture);
                dmaximum = Convert.ToDouble(tempsigLong[12 + toincIndex], System.Globalization.CultureInfo.InvariantCulture);
                dfactor = Convert.ToDouble(tempSiglong_1[0], System.Globalization.CultureInfo.InvariantCulture);
                doffset = Convert.ToDouble(tempSiglong_1[1], System.Globalization.CultureInfo.InvariantCulture);
            }
            catch (FormatException )
            {
            }
            finally
            {
                dminimum = Convert.ToDouble(tempsigLong[11 + toincIndex], System.Globalization.CultureInfo.InvariantCulture);
                dmaximum = Convert.ToDouble(tempsigLong[12 + toincIndex], System.Globalization.CultureInfo.InvariantCulture);
                dfactor = Convert.ToDouble(tempSiglong_1[0], System.Globalization.CultureInfo.InvariantCulture);
                doffset = Convert.ToDouble(tempSiglong_1[1], System.Globalization.CultureInfo.InvariantCulture);

            }

            // The quote split puts the unit in piece 1 and the receiver text in piece 2. The
            // receiver text is passed as the signal's sending node name, and "Vector__XXX" becomes
            // "".
            string unitPara = nameArray[1];//(for yunit)

            string receiverNode = nameArray[2].TrimStart(' ');
            if (receiverNode.Equals("Vector__XXX"))
            {
                receiverNode = "";
            }

            CSignalObject  objCSignalObject = new CSignalObject(
                dataType,					// (for dataType)
                byteOrder,                  //(for iFormat)
                dminimum,					//(for dMinimum)
                dmaximum,					//(for dMaximum)
                strSignalParamName,			//(for strSignalName)
                firstBit,					//(for iStartBit)
                length,						//(for iLength)
                doffset,					//(for dOffset)
                dfactor,				    //(for dFactor)
                unitPara,					//(for strUnit)
                isMultiplexed,				//(for isMultiplexed)
                isMultiPlextor,				//(for isMultiplexor)
                iMultPlexorValue,			//(for MultiplexorValue)
                receiverNode);
            return objCSignalObject;

        }

        /// <summary>
        /// Handles only message and signal comments; other CM_ kinds are ignored. The text is the
        /// first quoted piece, and splitting the whole line on spaces gives the identifier at 2
        /// and, for signals, the name at 3, as in CM_ SG_ 100 Speed "text"; An unknown identifier
        /// makes IndexOfKey return -1, and the indexer throws an exception that the catch swallows.
        /// </summary>
        private void getParamFromCm(string cmLine, int lineCount)
        {
            try
            {
                char[] cSperater = {'"'};
                if (cmLine.StartsWith("CM_ BO_"))
                {
                    
                   
                    string strMessageComment = cmLine.Split(cSperater)[1];
                    cSperater[0] = ' ';
                    uint procentualID = Convert.ToUInt32(cmLine.Split(cSperater)[2]);
                    _canMessagesList.Values[_canMessagesList.IndexOfKey(procentualID)].STRCOMMENT = strMessageComment;

                }
                else if (cmLine.StartsWith("CM_ SG_"))
                {
                  

                    string strSignalComment = cmLine.Split(cSperater)[1];
                    cSperater[0] = ' ';
                    string[] ParameterArray = cmLine.Split(cSperater);
                    uint procentualId = Convert.ToUInt32(ParameterArray[2]);
                    string strSignalName = ParameterArray[3];

                    foreach (CSignalObject objCSignalObjectTemp in _canMessagesList.Values[_canMessagesList.IndexOfKey(procentualId)].SIGNALOBJLIST)
                    {
                        if (objCSignalObjectTemp.strSignalName == strSignalName)
                        {
                            objCSignalObjectTemp.strSignalComment = strSignalComment;
                        }

                    }
                }
            }
            catch (Exception)
            {
            }

        }



        /// <summary>
        /// SIG_VALTYPE_ 100 Sig : 1; splits into SIG_VALTYPE_, 100, Sig, "", "", 1, "", which puts
        /// the code at 5. Code 1 sets DataType 2 and code 2 sets 3 on every signal of that message
        /// with the matching name; other codes change nothing.
        /// </summary>
        private void getParamFromSigValtype(string[] param, int lineCount)
        {
            try
            {
                int commentedataType;
                if (param[5].Equals("1"))
                {
                    commentedataType = 2;// 2 for single precision
                    foreach (CSignalObject objCSignalObjectTemp in _canMessagesList[Convert.ToUInt32(param[1])].SIGNALOBJLIST)
                    {
                        if (objCSignalObjectTemp.strSignalName == param[2])
                        {
                            objCSignalObjectTemp.DataType = commentedataType;
                        }

                    }
                }
                else if (param[5].Equals("2"))
                {
                    commentedataType = 3;// 3 for double precision
                    foreach (CSignalObject objCSignalObjectTemp in _canMessagesList[Convert.ToUInt32(param[1])].SIGNALOBJLIST)
                    {
                        if (objCSignalObjectTemp.strSignalName == param[2])
                        {
                            objCSignalObjectTemp.DataType = commentedataType;
                        }

                    }

                }
            }
            catch (Exception)
            {
            }
        }

        /// <summary>
        /// Only network-level declarations are kept. BA_DEF_  "Attr" INT 0 9; has an empty token at
        /// index 1, while object kinds such as BO_ and SG_ end in '_' and are skipped. The name is
        /// at index 3 when two spaces follow the keyword. A repeated declaration makes Add throw
        /// and is ignored, keeping the stored value.
        /// </summary>
        private void getParamFromBaDef(string[] param, int lineCount)
        {
            try
            {
                if (!param[1].EndsWith("_"))
                {
                    m_slAttributes.Add(param[3], "");

                }
            }
            catch (Exception)
            {
            }
           
        }


        /// <summary>
        /// The index follows ascending identifier order. An out-of-range index returns a new empty
        /// message rather than null, so callers cannot detect it by testing for null.
        /// </summary>
        public CCanMessageObject getMessageAtIndex(int i)
        {
            if (_canMessagesList.Count > i && i >= 0)
            {
                return _canMessagesList.Values[i];
            }
            else
            {
                return new CCanMessageObject();
            }
        }

        /// <summary>
        /// TryGetValue overwrites the out variable with null when the identifier is absent, so the
        /// new object is discarded and null is returned.
        /// </summary>
        public CCanMessageObject getMessageWithId(uint i)
        {
            CCanMessageObject CanMessageObject = new CCanMessageObject();
            _canMessagesList.TryGetValue(i, out CanMessageObject);
            return CanMessageObject;
        }


        public int getMessageCount()
        {
            return _canMessagesList.Count;
        }

        /// <summary>
        /// Messages, nodes and environment variables are cleared; attributes remain.
        /// </summary>
        public void clearAll()
        {
            _canMessagesList.Clear();
            _canNetWorkList.Clear();
            _envVariablesList.Clear();
        }

        /// <summary>
        /// Returns "" both for undeclared names and for declared names that received no value.
        /// </summary>
        public string GetAttribute(string Attribute)
        {
            if (m_slAttributes.ContainsKey(Attribute))
            {
                return m_slAttributes[Attribute];
            }
            else
            {
                return "";
            }
        }


        /// <summary>
        /// Returns the collection itself, keyed by variable name.
        /// </summary>
        public SortedList<string, CEnvironmentVariable> EnvironmentVariablesList 
        {
            get { return _envVariablesList; }
        }


    }
}
