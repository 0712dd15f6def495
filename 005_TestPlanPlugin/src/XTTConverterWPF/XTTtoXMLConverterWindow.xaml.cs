/*
 * Lets a user pick .xtt files, tick which to convert and choose an output folder, then writes one
 * XML document per ticked file through XttConverter_NPT. The window is its own DataContext, so
 * FileList and StatuslabelContent reach the view through PropertyChanged. Files are held as
 * CheckedXTTListBoxItem entries, and their IsChecked flag decides what is converted. The
 * constructor hooks assembly resolution to a fixed library path before any conversion runs, and
 * the output text box carries the target folder from the folder dialog to the convert handler.
 */
using OnDeviceTestCaseNs;
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.ComponentModel;
using System.Data;
using System.Linq;
using System.Reflection;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Markup;
using System.IO;
using System.Windows.Forms;
using XTTConverter;

namespace XTTConverterWPF
{
    public partial class XTTtoXMLConverterWindow : Window, INotifyPropertyChanged
    {
         /// <summary>
         /// Created lazily on first read, so bindings and the Clear/Add calls never see null.
         /// Assigning the same instance raises no change event.
         /// </summary>
         ObservableCollection<CheckedXTTListBoxItem> fileList;
         public ObservableCollection<CheckedXTTListBoxItem> FileList
         {
             get
             {
                 if (fileList == null)
                     fileList = new ObservableCollection<CheckedXTTListBoxItem>();
                 return fileList;
             }
             set
             {
                 if (fileList == value)
                     return;
                 fileList = value;
                 OnPropertyChanged("FileList");
             }
         }
        string statuslabelContent;
        public string StatuslabelContent
        {
            get { return statuslabelContent; }
            set { statuslabelContent = value; 
                if (PropertyChanged != null)
                {
                    PropertyChanged(this, new PropertyChangedEventArgs("StatuslabelContent"));

                }
            }
        }

        #region Handle PropertyChanged
        public event PropertyChangedEventHandler PropertyChanged;
        public void OnPropertyChanged(string propertyName)
        {
            if (PropertyChanged != null)
            {
                PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
            }
        }

        #endregion

        public List<OnDeviceTestCaseNs.TestCase> testCases = new List<OnDeviceTestCaseNs.TestCase>();
       /// <summary>
       /// The dialog instance lives as long as the window and is reused on every click.
       /// </summary>
       OpenFileDialog fileDlg = new OpenFileDialog();
       FolderBrowserDialog folderDlg = new FolderBrowserDialog();
       public XTTtoXMLConverterWindow()
        {
            this.InitializeComponent();
            this.DataContext = this;
            // A missing library only shows a message. Construction continues, and the resolver
            // below is still registered.
            if (!File.Exists(@"C:\Program Files (x86)\Talvavan\QDART\bin\QSPRTreeSchemaLibrary.dll"))
            {
                System.Windows.Forms.MessageBox.Show("Error C:\\Program Files (x86)\\Talvavan\\QDART\\bin\\QSPRTreeSchemaLibrary.dll not found");
            }
            // Every failed assembly lookup in the app domain is answered by loading this one file,
            // whatever assembly was requested. The handler is added again each time a window is
            // constructed.
            AppDomain.CurrentDomain.AssemblyResolve += (s, e) => Assembly.LoadFile(@"C:\Program Files (x86)\Talvavan\QDART\bin\QSPRTreeSchemaLibrary.dll");
           // Default output folder. The convert handler reads the target from this box, so a user
           // edit here changes where files are saved.
           tbOutputFolder.Text = @"C:\Talvavan\QDART\OnDeviceNPTTestCaseFiles";
        }
        private void bnSelectTestTree_Click(object sender, RoutedEventArgs e)
        {
            fileDlg.Filter = "Suite log files (*.xtt)|*.xtt";
            fileDlg.Multiselect = true;
            fileDlg.InitialDirectory = @"C:\Talvavan\QDART\NPT Plugin Generated Trees";
            if (fileDlg.ShowDialog() == System.Windows.Forms.DialogResult.OK)
            {
                // Confirming with OK replaces the whole list, and each new entry starts ticked.
                // Cancelling keeps the previous entries.
                FileList.Clear();
                foreach (string filename in fileDlg.FileNames)
                {
                    FileList.Add(new CheckedXTTListBoxItem(filename, true));
                }
                StatuslabelContent = "";
            }
        }

        private void button1_Click(object sender, RoutedEventArgs e)
        {
            FolderBrowserDialog DirDlg = new FolderBrowserDialog();
            DirDlg.RootFolder = System.Environment.SpecialFolder.Desktop;
            // The text box is overwritten with SelectedPath whatever the dialog result. Cancelling
            // therefore resets it to this preset path and discards any typed edit.
            DirDlg.SelectedPath = @"C:\Talvavan\QDART\OnDeviceNPTTestCaseFiles";
            DirDlg.ShowDialog();
            tbOutputFolder.Text = DirDlg.SelectedPath;
        }

        private void button2_Click(object sender, RoutedEventArgs e)
        {
            StatuslabelContent = "Converting, Please Wait";
            // The ticked paths are copied before the loop, so only items checked at click time are
            // converted, in list order.
            List<string> selectedFileList = FileList.Where(x => x.IsChecked == true).Select(x => x.FilePath).ToList();
            foreach (string selectedFile in selectedFileList)
            {
                // A fresh converter is created for each file. The declared type is XttConverter
                // while the instance is the NPT variant.
                XttConverter xttconvt = new XttConverter_NPT();
                System.Xml.Linq.XDocument doc = xttconvt.ConvertXttToXML(selectedFile);
                StatuslabelContent = "Converting " + selectedFile;
                // This runs once per file and does nothing when the folder already exists.
                System.IO.Directory.CreateDirectory(tbOutputFolder.Text);
                // Example: C:\in\suite1.xtt with output folder D:\out gives
                // D:\out\suite1_OnDevice.xml. Two selected files with the same name from different
                // folders write to the same path, and the later save replaces the earlier file.
                string savePath = tbOutputFolder.Text + @"\" + Path.GetFileNameWithoutExtension(selectedFile) + "_OnDevice.xml";
                doc.Save(savePath);
            }
            // Set only after the loop ends. An exception during conversion or saving skips the
            // remaining files and leaves the last "Converting" text.
            StatuslabelContent = "Conversion completed";
        }
    }

    #region local class to handle check and uncheck XTT files to convert
    public class CheckedXTTListBoxItem : INotifyPropertyChanged
    {
        public CheckedXTTListBoxItem() { }
        public CheckedXTTListBoxItem(string filePath, bool isChecked = false)
        {
            this.filePath = filePath;
            this.isChecked = isChecked;
            this.isVisible = true;
            // FileName is derived only here, as the path's name without extension. Setting
            // FilePath later does not update it.
            fileName = Path.GetFileNameWithoutExtension(filePath);
        }

        public event PropertyChangedEventHandler PropertyChanged;

        string filePath;
        public string FilePath
        {

            get { return filePath; }
            set
            {
                filePath = value;
                if (PropertyChanged != null)
                {
                    PropertyChanged(this, new PropertyChangedEventArgs("FilePath"));
                }
            }
        }
        string fileName;
        public string FileName
        {

            get { return fileName; }
            set
            {
                fileName = value;
                if (PropertyChanged != null)
                {
                    PropertyChanged(this, new PropertyChangedEventArgs("FileName"));
                }
            }
        }
        bool isChecked;
        public bool IsChecked
        {
            get { return isChecked; }
            set
            {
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
    #endregion
}
