/*
 * Reads a plot file line by line: a header of title, X label, Y label, semicolon-separated series
 * titles and a constellation line, then skips ahead to a line starting with "***", after which
 * each data line is split on spaces into a list of strings. PeekLine, ReadLine and ReadNextLine
 * share a one-line lookahead buffer, so a peeked line is handed to the next read instead of being
 * consumed from the stream again. lastLineRead records whichever line a read last returned.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms.DataVisualization.Charting;
using System.Linq;

namespace WindowsFormsApplication2
{
    public class BsvReader
    {
        private bool hasHeader;
        public bool HasHeader { get { return hasHeader; } set { hasHeader = value; } }

        private string Plot_Title;
        private List<string> Plot_Series_Titles = new List<string>();
        private string Plot_X_Label;
        private string Plot_Y_Label;
        private string Plot_Constellation;
        protected StreamReader bsvFileStreamReader;
        /// <summary>
        /// Empty string means nothing is buffered.
        /// </summary>
        private string lineFromPeek = "";
        private string lastLineRead = "";

        private Action<string> logger;

        public BsvReader(StreamReader sr, bool hasHeaders)
        {
            bsvFileStreamReader = sr;
            hasHeader = hasHeaders;
        }
        
        public void SetLogger(Action<string> loggerAction)
        {
            logger = loggerAction;
        }

        /// <summary>
        /// Does nothing until SetLogger has supplied an action.
        /// </summary>
        protected virtual void WriteLog(string msg)
        {
            if (logger != null)
            {
                logger(msg);
            }
        }

        /// <summary>
        /// Reads five header lines from qsr, then discards lines until one starts with "***" or the
        /// constructor's reader has nothing left to peek, and returns that final line, also stored
        /// as lastLineRead. For example, a series line "A;B" gives titles "A" and "B".
        /// </summary>
        public virtual string Get_Basic_Plot_Headers(StreamReader qsr)
        {
            Plot_Title     = qsr.ReadLine();
            Plot_X_Label   = qsr.ReadLine();
            Plot_Y_Label   = qsr.ReadLine();

            string plotSeriesTitle = qsr.ReadLine();            
            if (plotSeriesTitle != "")
            {
                char[] delim = new char[] { ';' };
                string[] Series_Arr = plotSeriesTitle.Split(delim);
                Plot_Series_Titles = Series_Arr.ToList();            
            }
            else
            {
                //default: if there are no Titles given use the Plot_Title
                Plot_Series_Titles.Add(Plot_Title);
            }

            Plot_Constellation = qsr.ReadLine();
            string tmp;
            do
            {
                tmp = qsr.ReadLine();
            } while ((!tmp.StartsWith("***")) && !ReachedEndOfFile());
            lastLineRead = tmp;
            return tmp;
        }

        public virtual string GetPlotTitle()
        {
            return Plot_Title;
        }

        public virtual string GetPlot_X_Label()
        {
            return Plot_X_Label;
        }

        public virtual string GetPlot_Y_Label()
        {
            return Plot_Y_Label;
        }

        /// <summary>
        /// Index must be below the number of titles parsed in Get_Basic_Plot_Headers, or the list
        /// indexer throws.
        /// </summary>
        public virtual string GetPlot_Series_Title(Int32 Index)
        {
            return Plot_Series_Titles[Index];
        }

        public virtual string GetPlot_Constellation()
        {
            return Plot_Constellation;
        }

        /// <summary>
        /// Splits on each single space, so "1  2" yields "1", "", "2". A null or empty line gives
        /// an empty list, and any exception is logged and also yields an empty list.
        /// </summary>
        protected virtual List<string> ParsebsvDelimitedLine(string line)
        {
            // Setup return value
            List<string> parsedResults = new List<string>();

            if (!string.IsNullOrEmpty(line))
            {
                try
                {
                    char[] delim = " ".ToCharArray();
                    string[] y_values = line.Split(delim);

                    if ((y_values != null) && (y_values.Length > 0))  // Always should be a Y value
                        parsedResults = y_values.ToList();
                }
                catch(Exception ex)
                {
                    WriteLog(ex.ToString());
                }
            }

            return parsedResults;
        }


        /// <summary>
        /// Same split and empty-list handling as ParsebsvDelimitedLine.
        /// </summary>
        protected virtual List<string> ParseSpaceDelimitedLine(string line)
        {
            List<string> parsedResults = new List<string>();

            if (!string.IsNullOrEmpty(line))
            {
                try
                {
                    char[] delim = " ".ToCharArray();
                    string[] y_values = line.Split(delim);

                    if ((y_values != null) && (y_values.Length > 0))
                        parsedResults = y_values.ToList();
                }
                catch(Exception ex)
                { 
                    WriteLog(ex.ToString());
                }
            }

            return parsedResults;
        }

        /// <summary>
        /// Peek returns -1 at end of stream, and the "&lt;= 0" test also counts a next character
        /// with code 0 as the end. With no reader, this reports false.
        /// </summary>
        public bool ReachedEndOfFile()
        {
            if ((bsvFileStreamReader != null) && 
                (bsvFileStreamReader.Peek() <= 0))
            {
                return true;
            }
                
            return false;
        }

        /// <summary>
        /// A buffered peek line is returned first and the buffer cleared. Otherwise a new line is
        /// read from the stream. Returns null only when the buffer is empty and the stream is at
        /// its end.
        /// </summary>
        public virtual List<string> ReadNextLine()
        {
            if ((lineFromPeek != "") || !ReachedEndOfFile())
            {
                if (lineFromPeek != "")
                {
                    string tmp = lineFromPeek;
                    lineFromPeek = "";
                    lastLineRead = tmp;

                    return ParsebsvDelimitedLine(tmp);
                }
                else
                {
                    lineFromPeek = "";
                    lastLineRead = bsvFileStreamReader.ReadLine();

                    return ParsebsvDelimitedLine(lastLineRead);
                }
            }

            return null;
        }

        /// <summary>
        /// Follows the same buffer-then-stream order as ReadNextLine, but returns the raw line
        /// instead of its split fields.
        /// </summary>
        public virtual string ReadLine()
        {
            if ((lineFromPeek != "") || !ReachedEndOfFile())
            {
                if (lineFromPeek != "")
                {
                    string tmp = lineFromPeek;
                    lineFromPeek = "";
                    lastLineRead = tmp;

                    return tmp;
                }
                else
                {
                    lineFromPeek = "";
                    lastLineRead = bsvFileStreamReader.ReadLine();

                    return lastLineRead;
                }
            }

            return null;
        }

        /// <summary>
        /// Reads from the stream only when the buffer is empty, so repeated peeks return the same
        /// line. At end of stream with an empty buffer this returns "".
        /// </summary>
        public virtual string PeekLine()
        {
            if (!ReachedEndOfFile() && (lineFromPeek == ""))
            {
                lineFromPeek = bsvFileStreamReader.ReadLine();
            }
            return lineFromPeek;
        }

        /// <summary>
        /// Peeking does not change this value; only reads and Get_Basic_Plot_Headers set it.
        /// </summary>
        public virtual string LastLineRead()
        {
            return lastLineRead;
        }
    }
}
