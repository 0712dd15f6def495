using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;

namespace NPTGUI
{
    /// <summary>
    /// A name and value pair read from ini files, tied to the connectivity path it applies to.
    /// </summary>
    public class Parameter
    {
        public string Name { get; set; }
        public string Value { get; set; }
        public string CompatibleConnID { get; set; }
    }

    /// <summary>
    /// The constructor creates every list empty, so callers can add or enumerate without null
    /// checks.
    /// </summary>
    public class TechInfo
    {
        public TechInfo()
        {
            CompatibleVictims = new List<string>();

            BandAndChannels = new List<BandToChans>();
            ActiveSlots = new List<string>();
            ConnectivityIDs = new List<string>();
            PollTypes = new List<string>();
            MultiAggressorRoles = new List<string>();
            AggDependencyFile = new List<string>();

            ParamsWhenAggressor = new List<Parameter>();
            ParamsWhenVictim = new List<Parameter>();
            MaxPower = new List<string>();
            VisibleOnGUI = new List<string>();
            TxSupportedOnGUI = new List<string>();
            SupportedVictimChainsOnGUI = new List<string>();
        }

        /// <summary>
        /// Must match the ini section names exactly, since lookups by section use this text.
        /// </summary>
        public string Alias { get; set; }             // tech name from defs.ini that matches ini section names
        public string NameOnNode { get; set; }      // tech name from defs.ini that matches remote tool's Aggressor key string (eg 'LTE2')

        // hold details about tech for GUI
        public List<string> CompatibleVictims { get; set; }  // technologies that this tech can operate simultaneously on separate CCs with (from defs.ini)
        public List<BandToChans> BandAndChannels { get; set; }   // bands/chans where L ini has entries (from L ini)
        public List<string> ActiveSlots { get; set; }  // slots that have connections and calpts where this tech is a victim subsys (from res lib)
        public List<string> ConnectivityIDs { get; set; }   // all connectivity paths that can generate aggressors this tech uses (from defs.ini and reslib)
        public List<string> PollTypes { get; set; }     // everything else in Poller NT_PollDefs->defs.ini (including some mistakes like 'um'), used this for lookup of waveform duration

        //derived from ini files
        public List<Parameter> ParamsWhenAggressor { get; set; }    // params like BW/Rank/Dimension/Layout from NPT.ini that are used if this tech is an aggressor
        public List<Parameter> ParamsWhenVictim { get; set; }       // params like BW/Rank/Dimension/Layout from NPT.ini that are used if this tech is a victim (2nd level NPT.ini sections)
        public List<string> MultiAggressorRoles { get; set; }   // roles that this tech can play in multi-aggressor waveform generation (BT Classic master/slave/HS slave)
        public List<string> AggDependencyFile { get; set; }      //one file/tech. tech dependency file created only if needed.              
        public List<string> MaxPower { get; set; }

        //these are settings we will not let the user influence / change.
        public List<string> VisibleOnGUI { get; set; }           // internal technologies only are exposed on the GUI (from defdata.ini)
        public List<string> TxSupportedOnGUI { get; set; }       // technologies that can tx replay only (where there is a replay .ini file written for this tech) (this is a fixed list)        
        public List<string> SupportedVictimChainsOnGUI { get; set; }        // by default 0,2 for most victim subsystems (for some, its either 0 or 2, not both) (from SWINT and NPT root tool code)

    }

}
