using System.Collections.ObjectModel;
using System.IO;

namespace EvlaRix
{
    /// <summary>
    /// A file or folder shown in the report trees, on the device or on the PC.
    /// </summary>
    public class Item
    {
        public string Name { get; set; }
        public string Path { get; set; }
    }

    public class Folder_Item : Item
    {
        public Folder_Item()
        {
            Items = new ObservableCollection<Item>();
        }

        public ObservableCollection<Item> Items { get; set; }
    }

    public class File_Item : Item
    {
    }

    /// <summary>
    /// Lists the folders under a device folder through adb, each holding the files in it.
    /// </summary>
    internal class ItemProvider_LA
    {
        ADBHelper.ADBClass adb = new ADBHelper.ADBClass();

        public ObservableCollection<Item> GetItems(string sno, string devicePath)
        {
            var items = new ObservableCollection<Item>();
            foreach (string folderName in adb.GetFolderList(sno, devicePath))
            {
                var folder = new Folder_Item { Name = folderName, Path = devicePath + folderName };
                foreach (string fileName in adb.GetFileList(sno, folder.Path))
                {
                    folder.Items.Add(new File_Item { Name = fileName, Path = folder.Path + "/" + fileName });
                }
                items.Add(folder);
            }
            return items;
        }
    }

    /// <summary>
    /// Lists a PC folder: its subfolders with their contents, then its files. A folder not yet
    /// created lists nothing.
    /// </summary>
    internal class ItemProvider_PC
    {
        public ObservableCollection<Item> GetItems(string folderPath)
        {
            var items = new ObservableCollection<Item>();
            if (!Directory.Exists(folderPath))
                return items;

            foreach (string subfolder in Directory.GetDirectories(folderPath))
            {
                items.Add(new Folder_Item { Name = System.IO.Path.GetFileName(subfolder), Path = subfolder, Items = GetItems(subfolder) });
            }
            foreach (string file in Directory.GetFiles(folderPath))
            {
                items.Add(new File_Item { Name = System.IO.Path.GetFileName(file), Path = file });
            }
            return items;
        }
    }

    /// <summary>
    /// A device file waiting to be downloaded, and where it goes on the PC.
    /// </summary>
    internal class ItemToCopy
    {
        public string sourcePath;
        public string destinationPath;

        public ItemToCopy(string sourcePath, string destinationPath)
        {
            this.sourcePath = sourcePath;
            this.destinationPath = destinationPath;
        }
    }
}
