using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Controls;
using Microsoft.Win32;
using System.ComponentModel;
using System.IO;
using System.Diagnostics;
using System.Windows;
using System.Windows.Input;
using System.Windows.Media;




namespace TestPlanPlugin
{
    /// <summary>
    /// TestPlanPlugin defines the elements and the plugin operations
    /// </summary>
    public partial class TestPlanPlugin : UserControl, INotifyPropertyChanged
    {

        /// <summary>
        /// Returns true when CurrentCases already holds a case equal to incomingCase on every
        /// listed field, including ID, so two cases that differ only in a field left out of this
        /// list still count as duplicates. The field list must stay the same as the one in
        /// IdentifyDuplicateCases, or a case rejected here could pass there or the reverse. An
        /// empty CurrentCases always gives false.
        /// </summary>
        private Boolean IsDuplicateCase(TestCase incomingCase)
        {
            foreach (TestCase t in CurrentCases)
            {
                // Fields are compared with ==, so for reference-typed fields this is reference or
                // operator equality as that type defines it, not a deep comparison.
                if (
                    incomingCase.AggTech == t.AggTech &&
                    incomingCase.VicTech == t.VicTech &&
                    incomingCase.AggBand == t.AggBand &&
                    incomingCase.VicBand == t.VicBand &&
                    incomingCase.Bandwidth == t.Bandwidth &&
                    incomingCase.AggBandwidth == t.AggBandwidth &&
                    incomingCase.NumRBs == t.NumRBs &&
                    incomingCase.StartRBs == t.StartRBs &&
                    incomingCase.NumRBs1 == t.NumRBs1 &&
                    incomingCase.StartRBs1 == t.StartRBs1 &&
                    incomingCase.ActiveSlot == t.ActiveSlot &&
                    incomingCase.AggActiveSlot == t.AggActiveSlot &&
                    incomingCase.ID == t.ID &&
                    incomingCase.AggID == t.AggID &&
                    incomingCase.PollType == t.PollType &&
                    incomingCase.SelfDesense == t.SelfDesense &&
                    incomingCase.Voltage == t.Voltage &&
                    incomingCase.JammerScan == t.JammerScan &&
                    incomingCase.SCELL2Band == t.SCELL2Band &&
                    incomingCase.SCELL3Band == t.SCELL3Band &&
                    incomingCase.SCELL4Band == t.SCELL4Band &&
                    incomingCase.SCELL5Band == t.SCELL5Band &&
                    incomingCase.AggTech2 == t.AggTech2 &&
                    incomingCase.AggBand2 == t.AggBand2 &&
                    incomingCase.Bandwidth2 == t.Bandwidth2 &&
                    incomingCase.NumRBs2 == t.NumRBs2 &&
                    incomingCase.StartRBs2 == t.StartRBs2 &&
                    incomingCase.ActiveSlot2 == t.ActiveSlot2 &&
                    incomingCase.ID2 == t.ID2 &&
                    incomingCase.PollType2 == t.PollType2 &&
                    incomingCase.AggTech3 == t.AggTech3 &&
                    incomingCase.AggBand3 == t.AggBand3 &&
                    incomingCase.Bandwidth3 == t.Bandwidth3 &&
                    incomingCase.NumRBs3 == t.NumRBs3 &&
                    incomingCase.StartRBs3 == t.StartRBs3 &&
                    incomingCase.ActiveSlot3 == t.ActiveSlot3 &&
                    incomingCase.ID3 == t.ID3 &&
                    incomingCase.PollType3 == t.PollType3 &&
                    incomingCase.VictimTx == t.VictimTx &&
                    incomingCase.RefScanOnly == t.RefScanOnly &&
                    incomingCase.DevicePowerType == t.DevicePowerType &&
                    incomingCase.TargetDeviceType == t.TargetDeviceType &&
                    incomingCase.MeasAveragingType == t.MeasAveragingType &&
                    incomingCase.FTMAPIType == t.FTMAPIType &&
                    incomingCase.ULCACarriers == t.ULCACarriers
                    )
                {
                    // Stops at the first match; how many other copies exist is not counted.
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// this function takes in an integer and the string that it would modify. it prefixes the number and adds an 's' to the word when the number is not 1.
        /// ie PluralString(1, "case") = "1 case"
        /// ie PluralString(2, "case") = "2 cases"
        /// </summary>
        /// <param name="num"></param>
        /// <param name="word"></param>
        /// <returns></returns>
        private string PluralString(int num, string word)
        {
            // Zero and negative numbers also get the "s", so PluralString(0, "case") is "0 cases"
            // and PluralString(-1, "case") is "-1 cases". Only the plain "s" form is produced, so
            // a word with an irregular plural comes out wrong.
            word = num.ToString() + " " + word;
            if (num != 1)
            {
                word += "s";
            }
            return word;
        }

        #region DLL Update Checking
        /// <summary>
        /// Checks to see if the current plugin is up to date
        /// </summary>
        private void CheckDLLUpdates()
        {
            // Runs two checks in order, first this plugin's DLL and then the execution DLL. The
            // label, cursor and Outdated flag are set for each one, and PluginStatus is updated
            // between them. Any failure in either check is swallowed and shown as "No update
            // available".
            this.PluginStatus = "Checking for Plugin Update";
            // The flag is cleared before the check so a failed check leaves it false and never
            // keeps an earlier true.
            OutDatedTestPlanPlugin = false;
            string version = null;

            //default version text
            version = "Unknown";

            //overwrite with actual DLL version if possible
            try
            {
                // If reading the assembly version throws, the label keeps "Unknown" and the update
                // check still runs.
                version = System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString();
            }
            catch { }

            string labelUpdateText = "NPT Test Plan Plugin DLL: " + version;

            try
            {
                //check if test plan plugin DLL has updates
                string LatestVersion = string.Empty;

                // On success TestPlanDLLUpdate holds the path of the newer package, and the click
                // handler opens the folder that contains it. When the call returns false or
                // throws, that out value is whatever RunDLLUpdate left in it.
                if (DLLUpdateChecker.RunDLLUpdate("EvlaRix.dll", out TestPlanDLLUpdate, out LatestVersion))
                {
                    //if an updated version is available, update the variables to reflect that
                    labelUpdateText += " (Version " + LatestVersion + " available, click here to update)";
                    labelTestPlanDLLUpdate.Content = labelUpdateText;
                    labelTestPlanDLLUpdate.Foreground = System.Windows.Media.Brushes.Red;
                    labelTestPlanDLLUpdate.Cursor = Cursors.Hand;
                    OutDatedTestPlanPlugin = true;
                    // Only the outdated case makes the label visible. The up-to-date case hides
                    // it, and the error case leaves visibility as it was before.
                    labelTestPlanDLLUpdate.Visibility = Visibility.Visible;
                }
                else
                {
                    //otherwise, set the display text to say up to date
                    labelUpdateText += " (Up to date)";
                    labelTestPlanDLLUpdate.Content = labelUpdateText;
                    labelTestPlanDLLUpdate.Foreground = System.Windows.Media.Brushes.Gray;
                    labelTestPlanDLLUpdate.Cursor = Cursors.Arrow;
                    labelTestPlanDLLUpdate.Visibility = Visibility.Hidden;
                }
            }
            catch
            {
                //if an error occurred while finding an updated version (perhaps the simulator was not available on the users machine),
                //then set the text to say no update is available and dont display it as a hyperlink
                labelUpdateText += " (No update available)";
                // Visibility is not changed here, so after a failed check the label stays visible
                // or hidden as it was.
                labelTestPlanDLLUpdate.Content = labelUpdateText;
                labelTestPlanDLLUpdate.Foreground = System.Windows.Media.Brushes.Gray;
                labelTestPlanDLLUpdate.Cursor = Cursors.Arrow;
            }

            this.PluginStatus = "Checking for Execution DLL Update";

            //assume the DLL is up to date until the check below finds an update
            OutDatedExecutionDLL = false;

            version = "Unknown";

            //default text
            try
            {
                // The version is read from this fixed install path. If the file is missing or the
                // read throws, version stays "Unknown" and the check below goes on with that text.
                version = DLLUpdateChecker.GetDLLVersion("C:\\HTE\\Tools\\SUITE-3G-EV\\Bin\\SubSysNPT_NET.dll").ToString();
            }
            catch { }


            labelUpdateText = "Execution Tree DLL: " + version;

            try
            {
                // A version string containing "9999" skips the update lookup completely and never
                // counts as outdated. The test is a substring match, so any version with 9999
                // anywhere in it, such as in the build part, takes this path. "Unknown" never
                // matches.
                if (version.Contains("9999"))
                {
                    labelUpdateText += " (Running Engineering dll Version) ";
                    labelTestExecutionDLLUpdate.Content = labelUpdateText;
                    labelTestExecutionDLLUpdate.Foreground = System.Windows.Media.Brushes.Gray;
                    labelTestExecutionDLLUpdate.Cursor = Cursors.Hand;
                    // The Hand cursor is kept even though there is no update here, so clicking
                    // still runs the button handler. That handler does nothing unless
                    // TestExecutionDLLUpdate has a path in it from an earlier check.
                    OutDatedExecutionDLL = false;
                    labelTestExecutionDLLUpdate.Visibility = Visibility.Visible;
                }
                else
                {
                    //check if execution DLL has an update
                    string LatestVersion = string.Empty;
                    // On success TestExecutionDLLUpdate holds the package that the click handler
                    // runs.
                    if (DLLUpdateChecker.RunDLLUpdate("SubSysNPT_NET.dll", out TestExecutionDLLUpdate, out LatestVersion))
                    {
                        //if update available, set variables to reflect that
                        labelUpdateText += " (Version " + LatestVersion + " available, click here to update)";
                        labelTestExecutionDLLUpdate.Content = labelUpdateText;
                        labelTestExecutionDLLUpdate.Foreground = System.Windows.Media.Brushes.Red;
                        labelTestExecutionDLLUpdate.Cursor = Cursors.Hand;
                        OutDatedExecutionDLL = true;
                        labelTestExecutionDLLUpdate.Visibility = Visibility.Visible;
                    }
                    else
                    {
                        //otherwise, set variables to specify up to date
                        labelUpdateText += " (Up to date)";
                        labelTestExecutionDLLUpdate.Content = labelUpdateText;
                        labelTestExecutionDLLUpdate.Foreground = System.Windows.Media.Brushes.Gray;
                        labelTestExecutionDLLUpdate.Cursor = Cursors.Arrow;
                        labelTestExecutionDLLUpdate.Visibility = Visibility.Hidden;
                    }
                }
            }
            catch
            {
                labelUpdateText += " (No update available)";
                labelTestExecutionDLLUpdate.Content = labelUpdateText;
                labelTestExecutionDLLUpdate.Foreground = System.Windows.Media.Brushes.Gray;
                labelTestExecutionDLLUpdate.Cursor = Cursors.Arrow;
            }
            this.PluginStatus = "Finished checking for updates";


        }

        #endregion

        #region DLL Update Buttons
        /// <summary>
        /// Opens the directory for the updated plugin
        /// </summary>
        private void ButtonTestPlanDLLUpdate_Click(object sender, RoutedEventArgs e)
        {
            // Does nothing until an update check has filled in the path. It opens the folder
            // containing the package, not the package itself.
            if (TestPlanDLLUpdate != null && TestPlanDLLUpdate != string.Empty)
            {
                try
                {
                    if (Directory.Exists(Path.GetDirectoryName(TestPlanDLLUpdate)))
                    {
                        // Process.Start on a directory opens it in the shell's file browser.
                        // Exceptions are swallowed, so a failure gives no feedback.
                        Process.Start(Path.GetDirectoryName(TestPlanDLLUpdate));
                    }
                }
                catch { }
            }
        }

        /// <summary>
        /// Runs the updated execution DLL package and checks the DLL versions again afterwards
        /// </summary>
        private void ButtonTestExecutionDLLUpdate_Click(object sender, RoutedEventArgs e)
        {
            // Runs the update package through the shell and blocks the UI thread until that
            // process exits, then checks again so the labels show the new version.
            if (TestExecutionDLLUpdate != null && TestExecutionDLLUpdate != string.Empty)
            {
                try
                {
                    System.Diagnostics.Process p = new System.Diagnostics.Process();
                    p.StartInfo.UseShellExecute = true;
                    p.StartInfo.FileName = TestExecutionDLLUpdate;
                    p.Start();
                    // WaitForExit makes sure the new DLL is in place before CheckDLLUpdates reads
                    // it. If the shell hands the file to an already running process and no new
                    // process is started, this can throw, and the catch then skips the re-check.
                    p.WaitForExit();

                    //re check the DLL updates
                    this.CheckDLLUpdates();
                }
                catch { }
            }
        }
        #endregion DLL Update Buttons

        #region Mouse/Text Input Events

        /// <summary>
        /// Attempts to identify duplicated test cases in the current CurrentCases ObservableCollection
        /// </summary>
        private void IdentifyDuplicateCases()
        {
            //avoiding a possible recursive method call from marking a case as duplicated or no longer duplicated
            if (DuplicateCheckInProgress)
            {
                return;
            }

            //set the variables that will prevent other functions from calling this function further
            bool tempBatchCaseAttributeEdit = BatchCaseAttributeEdit;
            // Both flags are restored only at the end of the method, with no try/finally. An
            // exception in between leaves DuplicateCheckInProgress true, and every later call then
            // returns at once.
            DuplicateCheckInProgress = true;
            // BatchCaseAttributeEdit is saved and turned off while Duplicate is being set on each
            // case, then put back to its earlier value, not just set to true.
            BatchCaseAttributeEdit = false;

            // Compares every pair once, which is O(n²) over CurrentCases. Every case in a matching
            // pair is marked, so the first copy is flagged as well as the later ones. With zero or
            // one case the loop does not run and nothing is marked.
            CurrentCasesHaveDuplicates = false;
            List<TestCase> duplicatedTestCases = new List<TestCase>();

            //compare all the cases pairwise starting with the first case
            for (int i = 0; i < CurrentCases.Count - 1; i++)
            {
                TestCase baseCase = CurrentCases[i];

                for (int j = i + 1; j < CurrentCases.Count; j++)
                {
                    TestCase internalCase = CurrentCases[j];

                    // This field list has to match the one in IsDuplicateCase exactly so that both
                    // places agree on what a duplicate is.
                    if (
                        baseCase.AggTech == internalCase.AggTech &&
                        baseCase.VicTech == internalCase.VicTech &&
                        baseCase.AggBand == internalCase.AggBand &&
                        baseCase.VicBand == internalCase.VicBand &&
                        baseCase.Bandwidth == internalCase.Bandwidth &&
                        baseCase.AggBandwidth == internalCase.AggBandwidth &&
                        baseCase.NumRBs == internalCase.NumRBs &&
                        baseCase.StartRBs == internalCase.StartRBs &&
                        baseCase.NumRBs1 == internalCase.NumRBs1 &&
                        baseCase.StartRBs1 == internalCase.StartRBs1 &&
                        baseCase.ActiveSlot == internalCase.ActiveSlot &&
                        baseCase.AggActiveSlot == internalCase.AggActiveSlot &&
                        baseCase.ID == internalCase.ID &&
                        baseCase.AggID == internalCase.AggID &&
                        baseCase.PollType == internalCase.PollType &&
                        baseCase.SelfDesense == internalCase.SelfDesense &&
                        baseCase.Voltage == internalCase.Voltage &&
                        baseCase.JammerScan == internalCase.JammerScan &&
                        baseCase.SCELL2Band == internalCase.SCELL2Band &&
                        baseCase.SCELL3Band == internalCase.SCELL3Band &&
                        baseCase.SCELL4Band == internalCase.SCELL4Band &&
                        baseCase.SCELL5Band == internalCase.SCELL5Band &&
                        baseCase.AggTech2 == internalCase.AggTech2 &&
                        baseCase.AggBand2 == internalCase.AggBand2 &&
                        baseCase.Bandwidth2 == internalCase.Bandwidth2 &&
                        baseCase.NumRBs2 == internalCase.NumRBs2 &&
                        baseCase.StartRBs2 == internalCase.StartRBs2 &&
                        baseCase.ActiveSlot2 == internalCase.ActiveSlot2 &&
                        baseCase.ID2 == internalCase.ID2 &&
                        baseCase.PollType2 == internalCase.PollType2 &&
                        baseCase.AggTech3 == internalCase.AggTech3 &&
                        baseCase.AggBand3 == internalCase.AggBand3 &&
                        baseCase.Bandwidth3 == internalCase.Bandwidth3 &&
                        baseCase.NumRBs3 == internalCase.NumRBs3 &&
                        baseCase.StartRBs3 == internalCase.StartRBs3 &&
                        baseCase.ActiveSlot3 == internalCase.ActiveSlot3 &&
                        baseCase.ID3 == internalCase.ID3 &&
                        baseCase.PollType3 == internalCase.PollType3 &&
                        baseCase.VictimTx == internalCase.VictimTx &&
                        baseCase.RefScanOnly == internalCase.RefScanOnly &&
                        baseCase.DevicePowerType == internalCase.DevicePowerType &&
                        baseCase.TargetDeviceType == internalCase.TargetDeviceType &&
                        baseCase.MeasAveragingType == internalCase.MeasAveragingType &&
                        baseCase.FTMAPIType == internalCase.FTMAPIType &&
                        baseCase.ULCACarriers == internalCase.ULCACarriers
                        )
                    {
                        // List.Contains uses TestCase.Equals. If Equals is not overridden, this is
                        // reference identity, which is what keeps two separate equal cases as two
                        // entries.
                        if (!duplicatedTestCases.Contains(baseCase))
                        {
                            duplicatedTestCases.Add(baseCase);
                        }

                        if (!duplicatedTestCases.Contains(internalCase))
                        {
                            duplicatedTestCases.Add(internalCase);
                        }

                        CurrentCasesHaveDuplicates = true;
                    }
                }
            }

            //now mark all the cases that were detected as a duplicate
            foreach (TestCase c in CurrentCases)
            {
                // Every case is written, so a case that is no longer a duplicate gets its flag
                // cleared. Each write can raise change notifications, which is why the guard flags
                // above are set.
                if (duplicatedTestCases.Contains(c))
                {
                    c.Duplicate = true;
                }
                else
                {
                    c.Duplicate = false;
                }
            }

            //return the control of the class variables to the other methods
            BatchCaseAttributeEdit = tempBatchCaseAttributeEdit;
            DuplicateCheckInProgress = false;
        }

      
        private void dataGridTestCases_LostFocus(object sender, RoutedEventArgs e)
        {
        }

        private void dataGridTestCases_LostKeyboardFocus(object sender, KeyboardFocusChangedEventArgs e)
        {
            //Unselect the current selection in the datagrid if focus has been removed
            if (e.NewFocus != null)
            {
                // Clears the grid selection only when focus moves to an element outside the data
                // grid. Focus moving to a cell or editor inside the grid keeps the selection. When
                // NewFocus is null, for example when the window loses focus, the selection is
                // kept.
                Visual foundParent = GetAncestorOfType(e.NewFocus as Visual, dataGridTestCases.GetType());

                if (foundParent == null)
                {
                    dataGridTestCases.UnselectAll();
                }
            }
        }

        /// <summary>
        /// Walks up the ancestors of a visual object to check if a certain type is one of its ancestors
        /// </summary>
        /// <param name="child">Child object to begin searching</param>
        /// <param name="ancestorType">Type of ancestor to check for</param>
        /// <returns>The found ancestor, null if not found</returns>
        public static Visual GetAncestorOfType(Visual child, Type ancestorType)
        {
            // The search starts at the child's parent, so the child itself is never returned even
            // if it has the requested type. A child that is not a Visual arrives here as null, and
            // VisualTreeHelper.GetParent throws on null.
            DependencyObject parent = VisualTreeHelper.GetParent(child);

            // IsInstanceOfType also matches subclasses of ancestorType.
            while (parent != null && !(ancestorType.IsInstanceOfType(parent)))
            {
                parent = VisualTreeHelper.GetParent(parent);
            }

            return parent as Visual;
        }

        #endregion

        #region Extra GUI code

        /// <summary>
        /// Event that triggers when a group box is clicked. The content of the box (Grid, ScrollViewer or StackPanel) is expanded/collapsed.
        /// Triggers on preview mouse click event.
        /// </summary>
        /// <param name="sender">The grouping box that was selected.</param>
        private void groupBox_MouseLeftButtonDown(object sender, MouseButtonEventArgs e)
        {
            GroupBox currentGrp = (GroupBox)sender;


            // The exact type is compared, so a subclass of Grid, ScrollViewer or StackPanel, or
            // any other content, is not toggled. Null content throws on GetType.
            if (currentGrp.Content.GetType() == typeof(Grid))
            {
                Grid currentItem = (Grid)currentGrp.Content;
                currentItem.Visibility = CollapseUncollapse(currentItem.Visibility);
            }
            else if (currentGrp.Content.GetType() == typeof(ScrollViewer))
            {
                ScrollViewer currentItem = (ScrollViewer)currentGrp.Content;
                currentItem.Visibility = CollapseUncollapse(currentItem.Visibility);
            }
            else if (currentGrp.Content.GetType() == typeof(StackPanel))
            {
                StackPanel currentItem = (StackPanel)currentGrp.Content;
                currentItem.Visibility = CollapseUncollapse(currentItem.Visibility);
            }
        }

        /// <summary>
        /// Helper function for the groupBox_MouseLeftButtonDown function. When a certain grouping box is clicked on an expand/contract form, this toggles the visibility.
        /// </summary>
        /// <param name="vis">The current visibility of the form object.</param>
        /// <returns>The flipped visibility of the form object.</returns>
        private static Visibility CollapseUncollapse(Visibility vis)
        {
            if (vis == Visibility.Collapsed)
            {
                // Only Collapsed becomes Visible. Both Visible and Hidden become Collapsed, so a
                // Hidden panel takes two clicks before it shows.
                return Visibility.Visible;
            }
            else
            {
                return Visibility.Collapsed;
            }
        }

        /// <summary>
        /// Show/Hide Columns of the Selection Table based on the number of Aggressor Carriers selected
        /// </summary>
        private void AggCountcomboBox_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Index 0, 1 and 2 mean one, two and three aggressor carriers. Columns that get hidden
            // are cleared first so no selections that can't be seen are left in them.
            if (AggCountcomboBox.SelectedIndex == 0)
            {
                //hide/clear second and third aggressor columns
                ClearAllSelectionBoxes2();
                ClearAllSelectionBoxes3();
                gridSelectionColumnsAgg2.Visibility = Visibility.Hidden;
                gridSelectionColumnsAgg3.Visibility = Visibility.Hidden;
            }
            else if (AggCountcomboBox.SelectedIndex == 1)
            {
                //hide/clear third aggressor column
                ClearAllSelectionBoxes3();
                gridSelectionColumnsAgg2.Visibility = Visibility.Visible;
                gridSelectionColumnsAgg3.Visibility = Visibility.Hidden;
            }
            else if (AggCountcomboBox.SelectedIndex == 2)
            {
                //show all three columns
                gridSelectionColumnsAgg3.Visibility = Visibility.Visible;
                gridSelectionColumnsAgg2.Visibility = Visibility.Visible;
            }
        }

        /// <summary>
        /// gives the victim TX checkbox the ability to accept null inputs (ie undetermined)
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void checkBoxVictimTx_Toggle(object sender, MouseButtonEventArgs e)
        {
            // The handler is on a mouse event and flips the value by hand. Negating a nullable
            // bool keeps null as null, so a checkbox in the undetermined state stays undetermined.
            checkBoxVictimTx.IsChecked = !checkBoxVictimTx.IsChecked;
        }

        #endregion

        #region Button Clicks

        /// <summary>
        /// Clears the checkmarks for all the selection controls besides victim tech/bw selection
        /// </summary>
        private void buttonClearCheckedAggSelections_Click(object sender, RoutedEventArgs e)
        {
            //Clear the selections
            SelectionAggTech.ToList().ForEach(x => x.IsChecked = false);
            SelectionAggBandwidth.ToList().ForEach(x => x.IsChecked = false);
            SelectionAggActiveSlot.ToList().ForEach(x => x.IsChecked = false);
            SelectionAggID.ToList().ForEach(x => x.IsChecked = false);
            SelectionPollType.ToList().ForEach(x => x.IsChecked = false);
            SelectionAggBand.ToList().ForEach(x => x.IsChecked = false);
            // This writes the backing field directly, so no property change notification for the
            // self-desense value is raised from here.
            m_selfDesense = false;
        }

        /// <summary>
        /// Opens the directory which contains the generated test trees (.xtt).
        /// </summary>
        private void buttonOpenTreeFolder_Click(object sender, RoutedEventArgs e)
        {
            // The folder is opened only if it exists, and otherwise nothing happens. The path is
            // fixed and not configurable.
            if (Directory.Exists("C:\\Talvavan\\QDART\\NPT Plugin Generated Trees"))
            {
                Process.Start("C:\\Talvavan\\QDART\\NPT Plugin Generated Trees");
            }
        }

        /// <summary>
        /// Opens the directory which contains the test plan folder.
        /// </summary>
        private void buttonOpenTestPlanFolder_Click(object sender, RoutedEventArgs e)
        {
            if (Directory.Exists("C:\\Talvavan\\QDART"))
            {
                Process.Start("C:\\Talvavan\\QDART");
            }
        }

        /// <summary>
        /// Opens the directory which contains the XLSX plan folder.
        /// </summary>
        private void buttonOpenOTestPlanFolder_Click(object sender, RoutedEventArgs e)
        {
            if (Directory.Exists("C:\\Talvavan\\QDART"))
            {
                Process.Start("C:\\Talvavan\\QDART");
            }
        }

        /// <summary>
        /// Checks which voltage selection combo box should be shown. 
        /// </summary>
        private void DevicePowerTypeComboBox_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Index 0 is the only power type that shows the voltage input. Hiding it does not
            // clear the value typed in, so textBoxVoltage keeps its text.
            if (DevicePowerTypeComboBox.SelectedIndex == 0)
            {
                textBoxVoltage.Visibility = Visibility.Visible;
                labelVoltage.Visibility = Visibility.Visible;
            }
            else
            {
                textBoxVoltage.Visibility = Visibility.Hidden;
                labelVoltage.Visibility = Visibility.Hidden;
            }
        }

        #region Button Click Functions
        /// <summary>
        /// This function calls the function to clear all of the selection boxes in the second aggressor columns.
        /// </summary>
        private void buttonClearCheckedAgg2Selections_Click(object sender, RoutedEventArgs e)
        {
            ClearAllSelectionBoxes2();
        }

        /// <summary>
        /// This function calls the function to clear all of the selection boxes in the third aggressor columns.
        /// </summary>
        private void buttonClearCheckedAgg3Selections_Click(object sender, RoutedEventArgs e)
        {
            ClearAllSelectionBoxes3();
        }

        #endregion Button Click Functions

        #endregion Button Clicks

        #region CheckBox Effects

        /// <summary>
        /// Function to check and/or take care of the FTM API Type checkbox
        /// </summary>
        private void labelFTMAPIType_Checked(object sender, MouseButtonEventArgs e)
        {
            //flip value
            if (checkBoxFTMAPIType.IsChecked == true)
            {
                // Flips the box from the label's mouse handler. An indeterminate (null) state
                // becomes true.
                checkBoxFTMAPIType.IsChecked = false;
            }
            else
            {
                checkBoxFTMAPIType.IsChecked = true;
            }
        }
        /// <summary>
        /// Behavior for when 3DLCA is checked. If checked, the SCELL2 band selection is shown and the selection notes are hidden.
        /// </summary>
        private void checkBox3DLCA_Checked(object sender, RoutedEventArgs e)
        {
            itemsControlSCELL2Band.Visibility = Visibility.Visible;
            labelSCELL2Band.Visibility = Visibility.Visible;
            labelSelectionNotes.Visibility = Visibility.Hidden;

            // Called after the visibility change so the selection boxes are rebuilt with SCELL2
            // already shown.
            UpdateSelectionBoxes();
        }

        /// <summary>
        /// Behavior for when 3DLCA is unchecked. 
        /// </summary>
        private void checkBox3DLCA_Unchecked(object sender, RoutedEventArgs e)
        {
            // The SCELL2 checks are not cleared here, unlike in DLCA_SelectionChanged.
            // labelSelectionNotes also stays hidden.
            itemsControlSCELL2Band.Visibility = Visibility.Hidden;
            labelSCELL2Band.Visibility = Visibility.Hidden;

            UpdateSelectionBoxes();
        }

        #endregion

        #region DLCA

        /// <summary>
        /// Shows/hides the SCELL band selections based on the number of downlink carriers chosen
        /// and, for multitech CA cases, rebuilds the carrier columns to match that number
        /// </summary>
        private void DLCA_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // The selected item is matched on its ToString text, so the items must render exactly
            // as "2DLCA" to "6DLCA". Any other text changes nothing except the final
            // UpdateSelectionBoxes. A null SelectedItem throws.
            if (DLCASelectcomboBox.SelectedItem.ToString() == "2DLCA")
            {
                // For each DLCA count, the SCELL bands above the chosen count are hidden and their
                // checks cleared, so a case can't keep bands that are no longer shown.
                this.itemsControlSCELL2Band.Visibility = Visibility.Hidden;
                this.labelSCELL2Band.Visibility = Visibility.Hidden;
                this.itemsControlSCELL3Band.Visibility = Visibility.Hidden;
                this.labelSCELL3Band.Visibility = Visibility.Hidden;
                this.itemsControlSCELL4Band.Visibility = Visibility.Hidden;
                this.labelSCELL4Band.Visibility = Visibility.Hidden;
                this.itemsControlSCELL5Band.Visibility = Visibility.Hidden;
                this.labelSCELL5Band.Visibility = Visibility.Hidden;
                SelectionSCELL2Band.ToList().ForEach(x => x.IsChecked = false);
                SelectionSCELL3Band.ToList().ForEach(x => x.IsChecked = false);
                SelectionSCELL4Band.ToList().ForEach(x => x.IsChecked = false);
                SelectionSCELL5Band.ToList().ForEach(x => x.IsChecked = false);
                // For MultiTechCA the carrier grid is rebuilt to N columns in total, with N the
                // DLCA count. ColumnDefinitions.Count includes the single base column, so 2DLCA
                // calls AddCarriers once and ends with 2 columns, assuming each call adds exactly
                // one column.
                if (this.TestCaseTypeSelectcomboBox.SelectedItem.ToString().Contains("MultiTechCA"))
                {
                    //Add the needed columns to grdMultiTechProperties
                    if (grdMultiTechProperties.ColumnDefinitions.Count == 1)
                    {
                        AddCarriers();
                    }
                    else
                    {
                        //We now need to Remove all carriers and add one carrier anyway.
                        while (grdMultiTechProperties.ColumnDefinitions.Count > 1)
                        {
                            // Column 0 is never removed. The loop assumes each RemoveCarriers call
                            // takes away at least one column; otherwise it would never end.
                            RemoveCarriers();
                        }
                        AddCarriers();
                    }
                }
            }
            else if (DLCASelectcomboBox.SelectedItem.ToString() == "3DLCA")
            {
                this.itemsControlSCELL2Band.Visibility = Visibility.Visible;
                this.labelSCELL2Band.Visibility = Visibility.Visible;
                this.itemsControlSCELL3Band.Visibility = Visibility.Hidden;
                this.labelSCELL3Band.Visibility = Visibility.Hidden;
                this.itemsControlSCELL4Band.Visibility = Visibility.Hidden;
                this.labelSCELL4Band.Visibility = Visibility.Hidden;
                this.itemsControlSCELL5Band.Visibility = Visibility.Hidden;
                this.labelSCELL5Band.Visibility = Visibility.Hidden;
                SelectionSCELL3Band.ToList().ForEach(x => x.IsChecked = false);
                SelectionSCELL4Band.ToList().ForEach(x => x.IsChecked = false);
                SelectionSCELL5Band.ToList().ForEach(x => x.IsChecked = false);
                if (this.TestCaseTypeSelectcomboBox.SelectedItem.ToString().Contains("MultiTechCA"))
                {
                    //Add the needed columns to grdMultiTechProperties
                    if (grdMultiTechProperties.ColumnDefinitions.Count == 1)
                    {
                        // Starting at the current count of 1 and adding up to 3 gives two
                        // AddCarriers calls, for three columns in total.
                        for (int i = grdMultiTechProperties.ColumnDefinitions.Count; i < 3; i++)
                        {
                            AddCarriers();
                        }
                    }
                    else
                    {
                        //We now need to Remove all carriers and add two carriers anyway.
                        while (grdMultiTechProperties.ColumnDefinitions.Count > 1)
                        {
                            RemoveCarriers();
                        }
                        for (int i = grdMultiTechProperties.ColumnDefinitions.Count; i < 3; i++)
                        {
                            AddCarriers();
                        }
                    }
                }
            }
            else if (DLCASelectcomboBox.SelectedItem.ToString() == "4DLCA")
            {
                this.itemsControlSCELL2Band.Visibility = Visibility.Visible;
                this.labelSCELL2Band.Visibility = Visibility.Visible;
                this.itemsControlSCELL3Band.Visibility = Visibility.Visible;
                this.labelSCELL3Band.Visibility = Visibility.Visible;
                this.itemsControlSCELL4Band.Visibility = Visibility.Hidden;
                this.labelSCELL4Band.Visibility = Visibility.Hidden;
                this.itemsControlSCELL5Band.Visibility = Visibility.Hidden;
                this.labelSCELL5Band.Visibility = Visibility.Hidden;
                SelectionSCELL4Band.ToList().ForEach(x => x.IsChecked = false);
                SelectionSCELL5Band.ToList().ForEach(x => x.IsChecked = false);
                if (this.TestCaseTypeSelectcomboBox.SelectedItem.ToString().Contains("MultiTechCA"))
                {
                    //Add the needed columns to grdMultiTechProperties
                    if (grdMultiTechProperties.ColumnDefinitions.Count == 1)
                    {
                        for (int i = grdMultiTechProperties.ColumnDefinitions.Count; i < 4; i++)
                        {
                            AddCarriers();
                        }
                    }
                    else
                    {
                        //We now need to Remove all carriers and add three carriers anyway.
                        while (grdMultiTechProperties.ColumnDefinitions.Count > 1)
                        {
                            RemoveCarriers();
                        }
                        for (int i = grdMultiTechProperties.ColumnDefinitions.Count; i < 4; i++)
                        {
                            AddCarriers();
                        }
                    }
                }
            }
            else if (DLCASelectcomboBox.SelectedItem.ToString() == "5DLCA")
            {
                this.itemsControlSCELL2Band.Visibility = Visibility.Visible;
                this.labelSCELL2Band.Visibility = Visibility.Visible;
                this.itemsControlSCELL3Band.Visibility = Visibility.Visible;
                this.labelSCELL3Band.Visibility = Visibility.Visible;
                this.itemsControlSCELL4Band.Visibility = Visibility.Visible;
                this.labelSCELL4Band.Visibility = Visibility.Visible;
                this.itemsControlSCELL5Band.Visibility = Visibility.Hidden;
                this.labelSCELL5Band.Visibility = Visibility.Hidden;
                SelectionSCELL5Band.ToList().ForEach(x => x.IsChecked = false);
                if (this.TestCaseTypeSelectcomboBox.SelectedItem.ToString().Contains("MultiTechCA"))
                {
                    //Add the needed columns to grdMultiTechProperties
                    if (grdMultiTechProperties.ColumnDefinitions.Count == 1)
                    {
                        for (int i = grdMultiTechProperties.ColumnDefinitions.Count; i < 5; i++)
                        {
                            AddCarriers();
                        }
                    }
                    else
                    {
                        //We now need to Remove all carriers and add four carriers anyway.
                        while (grdMultiTechProperties.ColumnDefinitions.Count > 1)
                        {
                            RemoveCarriers();
                        }
                        for (int i = grdMultiTechProperties.ColumnDefinitions.Count; i < 5; i++)
                        {
                            AddCarriers();
                        }
                    }
                }
            }
            else if (DLCASelectcomboBox.SelectedItem.ToString() == "6DLCA")
            {
                this.itemsControlSCELL2Band.Visibility = Visibility.Visible;
                this.labelSCELL2Band.Visibility = Visibility.Visible;
                this.itemsControlSCELL3Band.Visibility = Visibility.Visible;
                this.labelSCELL3Band.Visibility = Visibility.Visible;
                this.itemsControlSCELL4Band.Visibility = Visibility.Visible;
                this.labelSCELL4Band.Visibility = Visibility.Visible;
                this.itemsControlSCELL5Band.Visibility = Visibility.Visible;
                this.labelSCELL5Band.Visibility = Visibility.Visible;
                if (this.TestCaseTypeSelectcomboBox.SelectedItem.ToString().Contains("MultiTechCA"))
                {
                    //Add the needed columns to grdMultiTechProperties
                    if (grdMultiTechProperties.ColumnDefinitions.Count == 1)
                    {
                        for (int i = grdMultiTechProperties.ColumnDefinitions.Count; i < 6; i++)
                        {
                            AddCarriers();
                        }
                    }
                    else
                    {
                        //We now need to Remove all carriers and add five carriers anyway.
                        while (grdMultiTechProperties.ColumnDefinitions.Count > 1)
                        {
                            RemoveCarriers();
                        }
                        for (int i = grdMultiTechProperties.ColumnDefinitions.Count; i < 6; i++)
                        {
                            AddCarriers();
                        }
                    }
                }
            }
            // Runs for every selection, including one that matched no branch, so the selection
            // boxes always reflect the new visibility.
            UpdateSelectionBoxes();
        }
        #endregion DLCA
    
    }
}
