/*
 * Holds one text entry for a checkable list, with a checked flag and a visible flag. Each setter
 * stores its value and then raises PropertyChanged with that property's name, so a bound view can
 * refresh. Nothing in the class reads the flags itself.
 */
using System.ComponentModel;

namespace TestPlanPlugin
{
    public class CheckedListBoxItem : INotifyPropertyChanged
    {
        public CheckedListBoxItem() { }
        /// <summary>
        /// New items start visible. The parameterless constructor leaves Item null and both flags
        /// false.
        /// </summary>
        public CheckedListBoxItem(string item, bool isChecked = false)
        {
            this.item = item;
            this.isChecked = isChecked;
            this.isVisible = true;
        }

        public event PropertyChangedEventHandler PropertyChanged;

        string item;
        public string Item
        {

            get { return item; }
            set {
                item = value;
                // The null check skips raising the event when no listener is attached. The event
                // is raised even when the new value equals the old one.
                if (PropertyChanged != null)
                {
                    PropertyChanged(this, new PropertyChangedEventArgs("Item"));
                }
            }
        }
        bool isChecked;
        public bool IsChecked
        {
            get { return isChecked; }
            set { 
                isChecked = value;
                if (PropertyChanged != null)
                {
                    PropertyChanged(this, new PropertyChangedEventArgs("IsChecked"));
                }
            }
        }

        bool isVisible;
        public bool IsVisible
        {
            get { return isVisible; }
            set
            {
                isVisible = value;
                if (PropertyChanged != null)
                {
                    PropertyChanged(this, new PropertyChangedEventArgs("IsVisible"));
                }
            }
        }
    }
}
