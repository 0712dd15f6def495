/*
 * Handles the plan editor's tick boxes and its add and generate buttons. Unticking the header box
 * unticks the visible cases, and seven selection lists act as single-choice groups. In
 * multi-technology carrier-aggregation mode, a tick narrows one carrier's victim technology, band
 * and bandwidth lists to values still found among the unplanned cases. Adding cases first copies
 * each carrier's settings from MultiTechProperties into the plan and selection lists, then calls
 * AddSelectedCasesToGrid. Generating clones the plan with the current cases and writes an
 * execution tree, then hands its path to the host delegates or converts it into an on-device XML
 * file.
 */
using EvlaRix;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Controls.Primitives;
using System.Windows.Media;
using System.Windows.Media.Media3D;
using System.Windows.Media.Animation;
using System.Runtime.CompilerServices;
using System.Windows.Markup;
using System.Security.Cryptography;
using System.Windows.Documents;

namespace TestPlanPlugin
{
    /// <summary> Interaction logic for TestPlanPlugin.xaml</summary>

    public partial class TestPlanPlugin : UserControl, INotifyPropertyChanged
    {
        private void checkBoxHeaderMaster_Unchecked(object sender, RoutedEventArgs e)
        {
            // The grid's row selection is cleared first. Only cases with IsVisible set are then
            // unticked, so cases hidden by the current view keep whatever tick they had.
            dataGridTestCases.UnselectAll();
            foreach (TestCase tc in CurrentCases.Where(x => x.IsVisible))
                tc.IsChecked = false;
        }

        private void checkBoxJammerScan_Toggle(object sender, RoutedEventArgs e)
        {
            // Inverts the jammer-scan box's own IsChecked state each time this handler is raised.
            checkBoxJammerScan.IsChecked = !checkBoxJammerScan.IsChecked;
        }

        private void CheckBox_TechChecked(object sender, RoutedEventArgs e)
        {
            // The ticked box's list item is reached through its DataContext, so the handler works
            // for any box bound to a CheckedListBoxItem in SelectionAggTech.
            var checkedItem = (CheckedListBoxItem)((CheckBox)sender).DataContext;

            // Every other ticked item in the aggressor technology list is cleared, so the list
            // holds at most one tick, like a radio group. Unticking the chosen box ticks nothing
            // else, so the list can also end up with no tick.
            foreach (var x in SelectionAggTech)
            {
                if (x != checkedItem)
                {
                    if (x.IsChecked)
                        x.IsChecked = false;
                }
            }
        }

        private void CheckBox_TechUnchecked(object sender, RoutedEventArgs e)
        {

        }

        /// <summary>
        /// The second aggressor's technology boxes act as single choice in the same way.
        /// </summary>
        private void CheckBox_Tech2Checked(object sender, RoutedEventArgs e)
        {
            var checkedItem = (CheckedListBoxItem)((CheckBox)sender).DataContext;

            foreach (var x in SelectionAggTech2)
            {
                if (x != checkedItem)
                {
                    if (x.IsChecked)
                        x.IsChecked = false;
                }
            }
        }

        private void CheckBox_Tech2Unchecked(object sender, RoutedEventArgs e)
        {

        }

        /// <summary>
        /// The active slot, aggressor slot, ID, aggressor ID and poll type lists each keep at most
        /// one ticked item, in the same way as the technology list.
        /// </summary>
        private void CheckBox_ActiveSlotChecked(object sender, RoutedEventArgs e)
        {
            var checkedItem = (CheckedListBoxItem)((CheckBox)sender).DataContext;

            foreach (var x in SelectionActiveSlot)
            {
                if (x != checkedItem)
                {
                    if (x.IsChecked)
                        x.IsChecked = false;
                }
            }
        }

        private void CheckBox_AggActiveSlotChecked(object sender, RoutedEventArgs e)
        {
            var checkedItem = (CheckedListBoxItem)((CheckBox)sender).DataContext;

            foreach (var x in SelectionAggActiveSlot)
            {
                if (x != checkedItem)
                {
                    if (x.IsChecked)
                        x.IsChecked = false;
                }
            }
        }

        private void CheckBox_IDChecked(object sender, RoutedEventArgs e)
        {
            var checkedItem = (CheckedListBoxItem)((CheckBox)sender).DataContext;

            foreach (var x in SelectionID)
            {
                if (x != checkedItem)
                {
                    if (x.IsChecked)
                        x.IsChecked = false;
                }
            }
        }

        private void CheckBox_AggIDChecked(object sender, RoutedEventArgs e)
        {
            var checkedItem = (CheckedListBoxItem)((CheckBox)sender).DataContext;

            foreach (var x in SelectionAggID)
            {
                if (x != checkedItem)
                {
                    if (x.IsChecked)
                        x.IsChecked = false;
                }
            }
        }

        private void CheckBox_PollTypeChecked(object sender, RoutedEventArgs e)
        {
            var checkedItem = (CheckedListBoxItem)((CheckBox)sender).DataContext;

            foreach (var x in SelectionPollType)
            {
                if (x != checkedItem)
                {
                    if (x.IsChecked)
                        x.IsChecked = false;
                }
            }
        }

        private void CheckBox_MultiTechChecked(object sender, RoutedEventArgs e)
        {
            // Narrowing only happens when the selected case type's text contains the
            // multi-technology carrier-aggregation tag, and this expects an item to be selected in
            // the type combo box.
            if (TestCaseTypeSelectcomboBox.SelectedItem.ToString().Contains("MultiTechCA"))
            {
                // The carrier is found from the grid column of the combo box that holds the ticked
                // box. Column 1 maps to carrier index 0, column 2 to index 1, and so on.
                var comboBox = (ComboBox)GetAncestorOfType((Visual)sender, typeof(ComboBox));
                var selectedCarrier = Grid.GetColumn(comboBox);
                UpdateMultitechSelectionBoxes(selectedCarrier-1);
            }
        }

        private void CheckBox_GenChecked(object sender, RoutedEventArgs e)
        {
            // A tick in the general lists recomputes the dependent selection boxes through these
            // three update methods, in this order.
            UpdateSelectionBoxes();
            UpdateSelectionBoxes2();
            UpdateSelectionBoxes3();
        }

        private void UpdateMultitechSelectionBoxes(int carrier)
        {
            // The unplanned cases are copied to a list once, and each filter call below gets its
            // own fresh copy of that snapshot, so one call cannot affect the input of the next.
            var tempUnplannedCases = UnplannedCases.ToList();

            // These are the items currently ticked in this carrier's three lists; they are passed
            // as the filters for every query below.
            var selectionVictimTech = MultiTechProperties[carrier].VictimTech.Where(x => x.IsChecked).Select(x => x.Item).ToList();

            var selectionVictimBand = MultiTechProperties[carrier].VictimBand.Where(x => x.IsChecked).Select(x => x.Item).ToList();

            var selectionBandwidth = MultiTechProperties[carrier].VictimBandwidth.Where(x => x.IsChecked).Select(x => x.Item).ToList();

            List<string> selectionVictimTechFilteredItems = UnplannedCases.Select(x => x.VicTech).Where(x => x != string.Empty).Distinct().ToList<string>();

            List<string> selectionVictimBandFilteredItems = UnplannedCases.Select(x => x.VicBand).Where(x => x != string.Empty).Distinct().ToList<string>();

            List<string> selectionBandwidthFilteredItems = UnplannedCases.Select(x => x.Bandwidth).Where(x => x != string.Empty).Distinct().ToList<string>();

            var filteredItems = new List<string>();

            // For each of the three properties, GetFilteredPropertyValues is asked for its values
            // among the unplanned cases under the current ticks. Blank and repeated values are
            // then removed, so the first lists built above from all unplanned cases are replaced
            // by these narrowed ones.
            filteredItems = GetFilteredPropertyValues(FilterProperty.VicTech, tempUnplannedCases.ToList(), null, selectionVictimTech, selectionVictimBand, null,null, selectionBandwidth, null, null, null, null, null, null);
            selectionVictimTechFilteredItems = filteredItems.Where(x => x != string.Empty).Distinct().ToList();

            filteredItems = GetFilteredPropertyValues(FilterProperty.VicBand, tempUnplannedCases.ToList(), null, selectionVictimTech, selectionVictimBand, null, null, selectionBandwidth, null, null, null, null, null, null);
            selectionVictimBandFilteredItems = filteredItems.Where(x => x != string.Empty).Distinct().ToList();

            filteredItems = GetFilteredPropertyValues(FilterProperty.Bandwidth, tempUnplannedCases.ToList(), null, selectionVictimTech, selectionVictimBand, null, null, selectionBandwidth, null, null, null, null, null, null);
            selectionBandwidthFilteredItems = filteredItems.Where(x => x != string.Empty).Distinct().ToList();
            
            // Each narrowed list is applied to the matching list of the same carrier through
            // UpdateFilter, with false passed as its third argument.
            UpdateFilter(selectionVictimTechFilteredItems, MultiTechProperties[carrier].VictimTech, false);
            UpdateFilter(selectionVictimBandFilteredItems, MultiTechProperties[carrier].VictimBand, false);
            UpdateFilter(selectionBandwidthFilteredItems, MultiTechProperties[carrier].VictimBandwidth, false);
            OnPropertyChanged("MultiTechProperties[carrier].VictimTech");
            OnPropertyChanged("MultiTechProperties[carrier].VictimBand");
            OnPropertyChanged("MultiTechProperties[carrier].VictimBandwidth");
        }

        private void buttonAddTestCases_Click(object sender, RoutedEventArgs e)
        {
            // In multi-technology mode, carrier 0 is read without a count check, so
            // MultiTechProperties needs at least one entry here.
            if (TestCaseTypeSelectcomboBox.SelectedItem.ToString().Contains("MultiTechCA"))
            {
                // Carrier 0 fills both the generic plan fields and the selection lists used for
                // the primary victim, as well as the _c1 fields.
                SelectionBandwidth = MultiTechProperties[0].VictimBandwidth;
                SelectionVicTech = MultiTechProperties[0].VictimTech;
                SelectionVicBand = MultiTechProperties[0].VictimBand;
                CurrentPlan.IsMIMO = MultiTechProperties[0].IsMIMO;
                CurrentPlan.IsTxOn = MultiTechProperties[0].IsTxOn;
                CurrentPlan.BeamId = MultiTechProperties[0].BeamId;
                CurrentPlan.StartRBs = MultiTechProperties[0].StartRBs;
                CurrentPlan.NumRBs = MultiTechProperties[0].NumRBs;
                CurrentPlan.dl_mimo_c1 = MultiTechProperties[0].IsMIMO;
                // BeamId goes through Convert.ToInt32 for the per-carrier integer fields, while
                // the untouched BeamId above is kept as is.
                CurrentPlan.BeamID_c1 = Convert.ToInt32(MultiTechProperties[0].BeamId);
                CurrentPlan.VictimTx_c1 = MultiTechProperties[0].IsTxOn;
                // Each further carrier fills only its own _cN fields and its SCELL band selection.
                // For example, with three carriers only the blocks for indices 1 and 2 run, and
                // the _c4 and _c5 fields keep their earlier values; carriers past the fifth are
                // ignored.
                if (MultiTechProperties.Count > 1)
                {
                    CurrentPlan.dl_mimo_c2 = MultiTechProperties[1].IsMIMO;
                    CurrentPlan.BeamID_c2 = Convert.ToInt32(MultiTechProperties[1].BeamId);
                    SelectionSCELL2Band = MultiTechProperties[1].VictimBand;
                    CurrentPlan.StartRBs_c2 = MultiTechProperties[1].StartRBs;
                    CurrentPlan.NumRBs_c2 = MultiTechProperties[1].NumRBs;
                    CurrentPlan.VictimTx_c2 = MultiTechProperties[1].IsTxOn;
                }
                if (MultiTechProperties.Count > 2)
                {
                    CurrentPlan.dl_mimo_c3 = MultiTechProperties[2].IsMIMO;
                    CurrentPlan.BeamID_c3 = Convert.ToInt32(MultiTechProperties[2].BeamId);
                    SelectionSCELL3Band = MultiTechProperties[2].VictimBand;
                    CurrentPlan.StartRBs_c3 = MultiTechProperties[2].StartRBs;
                    CurrentPlan.NumRBs_c3 = MultiTechProperties[2].NumRBs;
                    CurrentPlan.VictimTx_c3 = MultiTechProperties[2].IsTxOn;
                }
                if (MultiTechProperties.Count > 3)
                {
                    CurrentPlan.dl_mimo_c4 = MultiTechProperties[3].IsMIMO;
                    CurrentPlan.BeamID_c4 = Convert.ToInt32(MultiTechProperties[3].BeamId);
                    SelectionSCELL4Band = MultiTechProperties[3].VictimBand;
                    CurrentPlan.StartRBs_c4 = MultiTechProperties[3].StartRBs;
                    CurrentPlan.NumRBs_c4 = MultiTechProperties[3].NumRBs;
                    CurrentPlan.VictimTx_c4 = MultiTechProperties[3].IsTxOn;
                }
                if (MultiTechProperties.Count > 4)
                {
                    CurrentPlan.dl_mimo_c5 = MultiTechProperties[4].IsMIMO;
                    CurrentPlan.BeamID_c5 = Convert.ToInt32(MultiTechProperties[4].BeamId);
                    CurrentPlan.StartRBs_c5 = MultiTechProperties[4].StartRBs;
                    CurrentPlan.NumRBs_c5 = MultiTechProperties[4].NumRBs;
                    SelectionSCELL5Band = MultiTechProperties[4].VictimBand;
                    CurrentPlan.VictimTx_c5 = MultiTechProperties[4].IsTxOn;
                }
                // Cases are added only after all carrier settings are in place, so the adding step
                // sees the values just copied.
                AddSelectedCasesToGrid();
            }
            else
            {
                AddSelectedCasesToGrid();
                // Outside multi-technology mode, both status labels are cleared after the cases
                // are added.
                ButtonActionLabel = "";
                ButtonActionLabel_OnDevice = "";
            }

        }

        private void buttonClearCheckedSelections_Click(object sender, RoutedEventArgs e)
        {
            ClearAllSelectionBoxes();
        }

        private void buttonGenerateTree_Click(object sender, RoutedEventArgs e)
        {
            ButtonActionLabel = "Generating Execution Tree...";
            // The tree is written and opened in the host but not run.
            GenerateTestCaseFile(false, true);
        }

        private void buttonGenerateAndRunTree_Click(object sender, RoutedEventArgs e)
        {
            ButtonActionLabel = "Generating Execution Tree...";
            // The tree is written, opened and then run.
            GenerateTestCaseFile(true, true);
        }

        private void buttonGenerateXML_Click(object sender, RoutedEventArgs e)
        {
            ButtonActionLabel = "Generating Execution Tree...";
            // Passing false for the tree flag takes the on-device path: the name comes from the
            // on-device file name box, and the written tree is converted to XML instead of being
            // opened.
            GenerateTestCaseFile(false, false);
        }

        /// <summary>
        /// Writes the plan's cases as an execution tree, named after the plan, into the generated
        /// trees folder and has the host open it (and run it when asked). For the phone, the tree
        /// is named after the on-device file name and converted into the on-device XML folder.
        /// </summary>
        private void GenerateTestCaseFile(bool run, bool tree)
        {
            // The tree flag picks the name. The plan name box is used for a host tree, and the
            // on-device file name box is used for XML output.
            string name = tree ? textBoxPlanName.Text : tbOnDeviceFileName.Text;
            // The name and the current cases are set on the object that Clone returns, not on
            // CurrentPlan itself.
            TestPlan plan = CurrentPlan.Clone();
            plan.TestPlanName = name;
            plan.TestCases.AddRange(CurrentCases);

            bool result;
            string treeFolder = "C:\\Talvavan\\QDART\\NPT Plugin Generated Trees";
            // Generation happens inside the constructor, and its success is reported only through
            // the out parameter; the created object is not kept.
            new TestTreeGenerator(plan, treeFolder, name + ".xtt", run, out result);
            // The path is built the same way the generator was given the folder and file name. For
            // example, the name Plan1 gives Plan1.xtt in the trees folder.
            string treePath = System.IO.Path.Combine(treeFolder, name + ".xtt");
            // On failure, neither branch below runs, so no tree is opened and no XML is written.
            if (!result)
            {
                ButtonActionLabel = "Execution tree generation failed.";
                ButtonActionLabel_OnDevice = "";
            }
            else if (tree)
            {
                ButtonActionLabel = "Execution tree generated: " + treePath;
                // Each host delegate is invoked only when it has been assigned. Running also
                // requires the run flag, so the tree is always opened before it is run.
                if (OpenTreeDelegate != null)
                    OpenTreeDelegate(treePath);
                if (run && RunTreeDelegate != null)
                    RunTreeDelegate();
            }
            else
            {
                // The XML is converted from the tree file that was just written, so the on-device
                // path still needs a successful tree write first. For the name Plan1, the output
                // is Plan1_OnDevice.xml.
                System.Xml.Linq.XDocument doc = new XTTConverter.XttConverter_NPT().ConvertXttToXML(treePath);
                // The on-device folder is created first so that saving does not depend on it
                // already existing.
                System.IO.Directory.CreateDirectory(OnDeviceXMLFolder);
                string xmlPath = System.IO.Path.Combine(OnDeviceXMLFolder, name + "_OnDevice.xml");
                doc.Save(xmlPath);
                ButtonActionLabel = "";
                ButtonActionLabel_OnDevice = "On-device test cases written: " + xmlPath;
            }
        }

        private void RowCheckBox_Checked(object sender, RoutedEventArgs e)
        {
            // BatchCaseAttributeEdit is false while this single row's tick is set, and it is set
            // back to true afterwards whatever its earlier value was.
            BatchCaseAttributeEdit = false;
            TestCase tc = (TestCase)((CheckBox)sender).DataContext;
            tc.IsChecked = true;
            BatchCaseAttributeEdit = true;
        }

        private void RowCheckBox_Unchecked(object sender, RoutedEventArgs e)
        {
            // Mirrors the checked handler: the flag is false while the row is unticked and true
            // again afterwards.
            BatchCaseAttributeEdit = false;
            TestCase tc = (TestCase)((CheckBox)sender).DataContext;
            tc.IsChecked = false;
            BatchCaseAttributeEdit = true;
        }
    }
}
