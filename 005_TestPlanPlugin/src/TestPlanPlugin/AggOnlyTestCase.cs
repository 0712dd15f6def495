using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.ComponentModel;

namespace TestPlanPlugin
{
    /// <summary>
    /// Raises PropertyChanged for IsChecked, IsVisible, Duplicate and RowColor only. The other
    /// properties are plain auto-properties and notify nothing.
    /// </summary>
    public class AggOnlyTestCase: INotifyPropertyChanged
    {
        /// <summary>
        /// Exposes the instance as a property, so a binding path can refer to the whole object.
        /// </summary>
        public AggOnlyTestCase Self { get { return this; } }
        private bool isChecked = false;
        /// <summary>
        /// Handles checkbox states per testcase. Currently only utilized in TestPlanEditor
        /// </summary>
        public bool IsChecked
        {
            get { return isChecked; }
            set
            {
                // Returning early on an unchanged value means no event is raised for a no-op set.
                if (isChecked == value)
                    return;

                isChecked = value;
                this.OnPropertyChanged("IsChecked");
            }
        }

        /// <summary>
        /// isVisible passes to TestCase when generating a test plan to ensure compliant input values
        /// </summary>
        private bool isVisible = false;
        public bool IsVisible
        {
            get { return isVisible; }

            set
            {
                if (isVisible == value)
                    return;

                isVisible = value;
                this.OnPropertyChanged("IsVisible");
            }
        }

        //ID of the case, possibly unneeded
        public string ID { get; set; }
        //name of the case, settable and gettable like all the properties
        public string ScriptName { get; set; }
        //fullpath of the script
        public string ScriptFullPath { get; set; }
        //script case RID
        public int TestCaseRID { get; set; }
        //script options RID
        public int ScriptOptionsRID { get; set; }
        //description file
        public string DescriptionFile { get; set; }
        //Configured Tech
        public string AggTech { get; set; }
        //Configured Band {Display String}
        public string AggBand { get; set; }
        //Configured Band {Used Encoding frontend}
        public string AggBandID { get; set; }
        //Configured Channel {QTest Value}
        public string AggChans { get; set; }
        //Configured Bandwidth {Display String}
        public string Bandwidth { get; set; }
        //Configured Bandwidth {Used Encoding, Normalized}
        public string BandwidthID { get; set; }
        //Stations, Either Station A |Find TestStation that is ID 1 or Station B|Find TestStation that is ID 2
        public string ActiveSlot { get; set; }
        public string PollType { get; set; }

        public string NumRBs
        { get; set; }

        public string StartRBs
        { get; set; }
        /// <summary>
        /// RowColor is derived from Duplicate, so both notifications are raised together.
        /// </summary>
        public bool Duplicate { get { return _duplicate; } set { if (_duplicate != value) { _duplicate = value; OnPropertyChanged("Duplicate"); OnPropertyChanged("RowColor"); } } }
        private bool _duplicate;
        public string RowColor
        {
            get
            {
                if (Duplicate)
                    return "Red";
                return "Black";
            }
        }

        //default constructor
        public AggOnlyTestCase()
        {

        }
        public AggOnlyTestCase(string aggtech, string aggband, string aggchans, string bandwidth, string activeslot, string connectivity_id, string polltype)
        {
            // Set through the fields, so no PropertyChanged is raised during construction. The
            // parameterless constructor leaves isVisible false and skips RemoveNulls.
            isChecked = false;
            isVisible = true;
            this.AggTech = aggtech;
            this.AggBandID = aggband;
            this.BandwidthID = bandwidth;
            // aggband and bandwidth must not be null: they are used before RemoveNulls runs.
            // Without a space, AggBand is never assigned here and ends up empty.
            if (AggBandID.Contains(" "))
            {
                //removes everything up to a space to get the display string for CA bands
                this.AggBand = aggband;
                // Terminates because the Contains check guarantees a space. Only the first space
                // is removed, e.g. "A B C" becomes "B C".
                while (!this.AggBand[0].Equals(' '))
                {
                    this.AggBand = this.AggBand.Remove(0, 1);
                }
                this.AggBand = this.AggBand.Remove(0, 1);
            }
            this.Bandwidth = bandwidth;
            // Unlike AggBand, a bandwidth with no space keeps its full raw text as the display
            // value.
            if (!this.Bandwidth.Equals("") && this.Bandwidth.Contains(" "))
            {
                //removes everything up to a space to get the display string for single carrier bands
                while (!this.Bandwidth[0].Equals(' '))
                {
                    this.Bandwidth = this.Bandwidth.Remove(0, 1);
                }
                this.Bandwidth = this.Bandwidth.Remove(0, 1);
            }
            this.AggChans = aggchans;
            this.ActiveSlot = activeslot;
            this.ID = connectivity_id;
            this.PollType = polltype;
            this.RemoveNulls();
        }

        /// <summary>
        /// Compares only the four configuration values, not script, path or slot. It uses the
        /// display strings, so IDs that differ only before their first space compare equal.
        /// </summary>
        public bool AttributesEqual(AggOnlyTestCase tempCase)
        {
            //used for breaking ties in script rank in case of agg config
            if (AggTech == tempCase.AggTech && AggBand == tempCase.AggBand && AggChans == tempCase.AggChans && Bandwidth == tempCase.Bandwidth)
                return true;
            else
                return false;
        }

        /// <summary>
        /// True only when all seven fields match exactly. The collected messages are only counted,
        /// never returned. A null and an empty string count as different, which matters for cases
        /// built without RemoveNulls.
        /// </summary>
        public bool Comparable(AggOnlyTestCase tempCase)
        {
            //used for finding dupes
            List<string> errors = new List<string>();
            if (AggTech != tempCase.AggTech)
            {
                errors.Add("Tech: " + AggTech + "--" + tempCase.AggTech);
            }

            if (AggBand != tempCase.AggBand)
            {
                errors.Add("Band: " + AggBand + "---" + tempCase.AggBand);
            }

            if (AggChans != tempCase.AggChans)
            {
                errors.Add("Chan: " + AggChans + "---" + tempCase.AggChans);
            }

            if (Bandwidth != tempCase.Bandwidth)
            {
                errors.Add("Bandwidth: " + Bandwidth + "---" + tempCase.Bandwidth);
            }

            if (ScriptFullPath != tempCase.ScriptFullPath)
            {
                errors.Add("FullPath: " + ScriptFullPath + "---" + tempCase.ScriptFullPath);
            }

            if (ScriptName != tempCase.ScriptName)
            {
                errors.Add("ScriptName: " + ScriptName + "---" + tempCase.ScriptName);
            }

            if (ActiveSlot != tempCase.ActiveSlot)
            {
                errors.Add("Station: " + ActiveSlot + "---" + tempCase.ActiveSlot);
            }

            if (errors.Count == 0)
                return true;
            else
                return false;
        }

        /// <summary>
        /// Normalizes missing values to empty so the equality checks treat them alike. AggBandID,
        /// BandwidthID, DescriptionFile, NumRBs and StartRBs are left as they are.
        /// </summary>
        private void RemoveNulls()
        {
            if (AggTech == null)
                AggTech = string.Empty;

            if (AggBand == null)
                AggBand = string.Empty;

            if (AggChans == null)
                AggChans = string.Empty;

            if (Bandwidth == null)
                Bandwidth = string.Empty;

            if (ScriptFullPath == null)
                ScriptFullPath = string.Empty;

            if (ScriptName == null)
                ScriptName = string.Empty;

            if (ActiveSlot == null)
                ActiveSlot = string.Empty;

            if (ID == null)
                ID = string.Empty;

            if (PollType == null)
                PollType = string.Empty;
        }
        public AggOnlyTestCase Clone()
        {
            // Passes the ID forms so the display strings are derived again. ScriptName and
            // ScriptFullPath come out empty, the RIDs, DescriptionFile, IsChecked and Duplicate
            // are not copied, and IsVisible becomes true.
            AggOnlyTestCase clonedTestCase = new AggOnlyTestCase(this.AggTech, this.AggBandID, this.AggChans, this.BandwidthID, this.ActiveSlot, this.ID, this.PollType);
            clonedTestCase.NumRBs = this.NumRBs;
            clonedTestCase.StartRBs = this.StartRBs;
            return clonedTestCase;
        }

        #region INotifyProperty
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// With no subscribers, nothing is raised.
        /// </summary>
        public void OnPropertyChanged(string propertyName)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new System.ComponentModel.PropertyChangedEventArgs(propertyName));
            }
        }
        #endregion //INotifyProperty
    }
}
