/*
 * Holds bindable state for a view: three caller-supplied collections of checked-list items plus
 * five editable values. Each setter stores its value, then raises PropertyChanged with the
 * property's name so bound controls refresh.
 */
using System.Collections.ObjectModel;
using System.ComponentModel;
using TestPlanPlugin;

namespace EvlaRix
{
    internal class MultiTechCAViewModel : INotifyPropertyChanged
    {
        /// <summary>
        /// These collections are the caller's instances and are set only in the constructor, so
        /// item changes made elsewhere show in the bound lists.
        /// </summary>
        public ObservableCollection<CheckedListBoxItem> VictimTech { get; private set; }
        public ObservableCollection<CheckedListBoxItem> VictimBand { get; private set; }
        public ObservableCollection<CheckedListBoxItem> VictimBandwidth { get; private set; }

        private string beamId;
        public string BeamId {
            get { return beamId; }
            set {
                // The event fires on every assignment, even when the value is unchanged.
                beamId = value; PropertyChanged(this, new PropertyChangedEventArgs("BeamId")); }
        }

        private bool isMIMO;
        public bool IsMIMO {
            get { return isMIMO; }
            set { isMIMO = value; PropertyChanged(this, new PropertyChangedEventArgs("IsMIMO")); }
        }

        private bool isTxOn;
        public bool IsTxOn {
            get { return isTxOn; }
            set { isTxOn = value; PropertyChanged(this, new PropertyChangedEventArgs("IsTxOn")); }
        }

        /// <summary>
        /// Kept as text; nothing here parses or range-checks it.
        /// </summary>
        private string startRBs;
        public string StartRBs {
            get { return startRBs; }
            set { startRBs = value; PropertyChanged(this, new PropertyChangedEventArgs("StartRBs")); }
        }

        private string numRBs;
        public string NumRBs {
            get { return numRBs; }
            set { numRBs = value; PropertyChanged(this, new PropertyChangedEventArgs("NumRBs")); }
        }

        /// <summary>
        /// Stores the references as given, with no copying or null checks.
        /// </summary>
        public MultiTechCAViewModel(ObservableCollection<CheckedListBoxItem> VictimTech, ObservableCollection<CheckedListBoxItem> VictimBand,
            ObservableCollection<CheckedListBoxItem> VictimBandwidth)
        {
            this.VictimTech = VictimTech;
            this.VictimBand = VictimBand;
            this.VictimBandwidth = VictimBandwidth;
        }
        /// <summary>
        /// The empty delegate lets setters invoke the event with no subscribers and no null check.
        /// </summary>
        public event PropertyChangedEventHandler PropertyChanged = delegate { };
    }
}
