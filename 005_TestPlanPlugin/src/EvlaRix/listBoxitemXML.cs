namespace EvlaRix
{
    using System;
    using System.ComponentModel;

    /// <summary>
    /// List entry for an XML test-case file: path in FilePath, shown name in FileName.
    /// </summary>
    /// 
    public class listBoxitemXML : INotifyPropertyChanged
    {
        private string filePath;
        private string fileName;
        private string toolTipMessage;

        public event PropertyChangedEventHandler PropertyChanged;

        /// <summary>
        /// Initializes a new instance of the <see cref="listBoxitemXML"/> class.
        /// </summary>
        /// <param name="xmlName">To intialize file Path</param>
        /// <param name="IsAndroidFilePath">To intialize isAndroidFilePath</param>
        /// 
        public listBoxitemXML(string xmlName, bool IsAndroidFilePath)
        {
            this.FilePath = xmlName;
            // Built from the stored path, so FilePath must be set first. The hint is fixed here;
            // later FilePath changes leave it unchanged.
            this.ToolTipMessage = this.filePath + Environment.NewLine + "Right click for more options..";
            if (IsAndroidFilePath)
            {
                this.fileName = xmlName;
            }
            else
            {
                // A null path gives a null name, and invalid path characters throw
                // ArgumentException.
                this.fileName = System.IO.Path.GetFileNameWithoutExtension(xmlName);
            }
        }

        /// <summary>
        /// Gets or sets ToolTipMessage.
        /// </summary>
        public string ToolTipMessage
        {
            get
            {
                return this.toolTipMessage;
            }

            set
            {
                this.toolTipMessage = value;
                // The event is null while no handler is attached, so it is checked before raising.
                if (this.PropertyChanged != null)
                {
                    this.PropertyChanged(this, new PropertyChangedEventArgs("ToolTipMessage"));
                }
            }
        }

        /// <summary>
        /// Gets or sets FilePath.
        /// </summary>
        public string FilePath
        {
            get
            {
                return this.filePath;
            }

            set
            {
                this.filePath = value;
            }
        }

        /// <summary>
        /// Gets or sets FileName.
        /// </summary>
        public string FileName
        {
            get
            {
                return this.fileName;
            }

            set
            {
                this.fileName = value;
            }
        }
    }
}
