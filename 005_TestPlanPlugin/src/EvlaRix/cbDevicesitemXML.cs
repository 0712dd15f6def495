namespace EvlaRix
{
    using System.ComponentModel;

    /// <summary>
    /// A model to hold SerialNumber,ProductModel and Combined info namely Combined info
    /// </summary>
    /// 
    public class cbDevicesitemXML : INotifyPropertyChanged
    {
        private string sno;
        private string productModel;
        private string combinedInfo;
        private bool isOffline;
        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Initializes a new instance of the <see cref="cbDevicesitemXML"/> class.
        /// </summary>
        /// <param name="sno">To intialize SerialNumber</param>
        /// <param name="productmodel">To intialize ProductModel</param>
        /// <param name="Offline">To intialize IsOffline</param>
        /// 
        public cbDevicesitemXML(string sno, string productmodel, bool Offline)
        {
            // The setters raise PropertyChanged, but no handler can be attached yet, so nothing is
            // signalled during construction.
            this.Sno = sno;
            this.ProductModel = productmodel;
            // Trim throws NullReferenceException when productmodel is null. Only the model is
            // trimmed, not the serial number, e.g. " X1 " and "123" give "X1 (123)".
            this.CombinedInfo = this.ProductModel.Trim() + " (" + this.Sno + ")";
            if (Offline)
            {
                IsOffline = true;
                // Offline appends a suffix, e.g. "X1 (123) Offline". Either branch overwrites the
                // value set just above.
                this.CombinedInfo = this.ProductModel.Trim() + " (" + this.Sno + ") Offline";
            }
            else
            {
                IsOffline = false;
                this.CombinedInfo = this.ProductModel.Trim() + " (" + this.Sno + ")";
            }
        }

        /// <summary>
        /// Gets or sets SerialNumber
        /// </summary>
        public string Sno
        {
            get
            {
                return this.sno;
            }

            set
            {
                this.sno = value;
                // Checked for null because the event has no handlers until something subscribes.
                if (this.PropertyChanged != null)
                {
                    this.PropertyChanged(this, new PropertyChangedEventArgs("Sno"));
                }
            }
        }

        /// <summary>
        /// Gets or sets ProductModel
        /// </summary>
        public string ProductModel
        {
            get
            {
                return this.productModel;
            }

            set
            {
                this.productModel = value;
                if (this.PropertyChanged != null)
                {
                    this.PropertyChanged(this, new PropertyChangedEventArgs("ProductModel"));
                }
            }
        }

        /// <summary>
        /// Gets or sets CombinedInfo
        /// </summary>
        public string CombinedInfo
        {
            get
            {
                return this.combinedInfo;
            }

            set
            {
                // CombinedInfo is never rebuilt when Sno, ProductModel or IsOffline change later.
                // Callers must set it themselves to keep the display in step.
                this.combinedInfo = value;
                if (this.PropertyChanged != null)
                {
                    this.PropertyChanged(this, new PropertyChangedEventArgs("CombinedInfo"));
                }
            }
        }

        /// <summary>
        /// Gets or sets IsOffline
        /// </summary>
        public bool IsOffline
        {
            get
            {
                return this.isOffline;
            }

            set
            {
                this.isOffline = value;
                if (this.PropertyChanged != null)
                {
                    this.PropertyChanged(this, new PropertyChangedEventArgs("IsOffline"));
                }
            }
        }
    }
}
