/*
 * Builds new test cases from the user's checkbox selections and appends them to CurrentCases. It
 * reads the checked items of each selection column, checks that no required column is left empty,
 * and narrows UnplannedCases, UnplannedAgg2Cases and UnplannedAgg3Cases by those selections. Each
 * surviving victim/aggressor-1 case is copied, stamped with plan-wide and form-wide settings, and
 * multiplied by the aggressor-2 and aggressor-3 lists as the aggressor count requires. Duplicates
 * go through a Yes/No/Cancel prompt, self-desense cases are adjusted or held back, and the outcome
 * is reported through PluginStatus.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using Microsoft.Win32;

namespace TestPlanPlugin
{
    /// <summary>
    /// Interaction logic for TestPlanPlugin.xaml
    /// </summary>
    public partial class TestPlanPlugin : System.Windows.Controls.UserControl
    {


        /// <summary>
        /// Runs as one pass that either returns early with nothing changed (a failed selection
        /// check, or Cancel at the duplicate prompt) or ends by adding cases to CurrentCases,
        /// setting PluginStatus and calling IdentifyDuplicateCases.
        /// </summary>
        private void AddSelectedCasesToGrid()
        {
            // Each Selection* collection holds items with an IsChecked flag and an Item string,
            // and only the Item strings of checked entries are kept. An empty list later means
            // that column does not filter anything.
            List<string> SelectedAggTechs = (from x in SelectionAggTech where x.IsChecked == true select x.Item).ToList();
            List<string> SelectedAggBands = (from x in SelectionAggBand where x.IsChecked == true select x.Item).ToList();
            List<string> SelectedChans = (from x in SelectionChan where x.IsChecked == true select x.Item).ToList();
            List<string> SelectedBandwidths = (from x in SelectionBandwidth where x.IsChecked == true select x.Item).ToList();
            List<string> SelectedAggBandwidths = (from x in SelectionAggBandwidth where x.IsChecked == true select x.Item).ToList();
            List<string> SelectedVicTechs = (from x in SelectionVicTech where x.IsChecked == true select x.Item).ToList();
            List<string> SelectedVicBand = (from x in SelectionVicBand where x.IsChecked == true select x.Item).ToList();
            List<string> SelectedActiveSlots = (from x in SelectionActiveSlot where x.IsChecked == true select x.Item).ToList();
            List<string> SelectedAggActiveSlots = (from x in SelectionAggActiveSlot where x.IsChecked == true select x.Item).ToList();
            List<string> SelectedIDs = (from x in SelectionID where x.IsChecked == true select x.Item).ToList();
            List<string> SelectedAggIDs = (from x in SelectionAggID where x.IsChecked == true select x.Item).ToList();
            List<string> SelectedPollTypes = (from x in SelectionPollType where x.IsChecked == true select x.Item).ToList();
            List<string> SelectedSCELL2Bands = (from x in SelectionSCELL2Band where x.IsChecked == true select x.Item).ToList();
            List<string> SelectedSCELL3Bands = (from x in SelectionSCELL3Band where x.IsChecked == true select x.Item).ToList();
            List<string> SelectedSCELL4Bands = (from x in SelectionSCELL4Band where x.IsChecked == true select x.Item).ToList();
            List<string> SelectedSCELL5Bands = (from x in SelectionSCELL5Band where x.IsChecked == true select x.Item).ToList();
            // These start empty, and the empty value is copied onto every case when no band is
            // checked for that secondary cell.
            string SelectedSCELL2Band = "";
            string SelectedSCELL2BandID = "";
            string SelectedSCELL2Chans = "";
            string SelectedSCELL3Band = "";
            string SelectedSCELL3BandID = "";
            string SelectedSCELL3Chans = "";
            string SelectedSCELL4Band = "";
            string SelectedSCELL4BandID = "";
            string SelectedSCELL4Chans = "";
            string SelectedSCELL5Band = "";
            string SelectedSCELL5BandID = "";
            string SelectedSCELL5Chans = "";
            string SelectedSCELL6Band = "";
            string SelectedSCELL6BandID = "";
            string SelectedSCELL6Chans = "";
            string SelectedSCELL7Band = "";
            string SelectedSCELL7BandID = "";
            string SelectedSCELL7Chans = "";
            // Only the first checked band of each secondary-cell column is used. Its band ID and
            // channel string come from TreeOptions, so checking two bands in the same column still
            // yields a single band.
            if (SelectedSCELL2Bands.Count > 0)
            {
                SelectedSCELL2Band = SelectedSCELL2Bands[0];
                SelectedSCELL2BandID = TreeOptions.getCABandIDfromBand(SelectedSCELL2Band);
                SelectedSCELL2Chans = TreeOptions.getCAChanfromBand(SelectedSCELL2Band);
            }
            if (SelectedSCELL3Bands.Count > 0)
            {
                SelectedSCELL3Band = SelectedSCELL3Bands[0];
                SelectedSCELL3BandID = TreeOptions.getCABandIDfromBand(SelectedSCELL3Band);
                SelectedSCELL3Chans = TreeOptions.getCAChanfromBand(SelectedSCELL3Band);
            }
            if (SelectedSCELL4Bands.Count > 0)
            {
                SelectedSCELL4Band = SelectedSCELL4Bands[0];
                SelectedSCELL4BandID = TreeOptions.getCABandIDfromBand(SelectedSCELL4Band);
                SelectedSCELL4Chans = TreeOptions.getCAChanfromBand(SelectedSCELL4Band);
            }
            if (SelectedSCELL5Bands.Count > 0)
            {
                SelectedSCELL5Band = SelectedSCELL5Bands[0];
                SelectedSCELL5BandID = TreeOptions.getCABandIDfromBand(SelectedSCELL5Band);
                SelectedSCELL5Chans = TreeOptions.getCAChanfromBand(SelectedSCELL5Band);
            }
            // Blocks the add when a victim column offering more than one option has nothing
            // checked. Bandwidth uses a threshold of zero, so even a single-option bandwidth
            // column must be checked; a one-option victim tech column left unchecked passes.
            if (SelectionVicTech.Count > 1 && SelectedVicTechs.Count() == 0 ||
                SelectionVicBand.Count > 1 && SelectedVicBand.Count() == 0 ||
                (SelectionBandwidth.Count > 0 && SelectedBandwidths.Count() == 0) ||
                (SelectionActiveSlot.Count > 1 && SelectedActiveSlots.Count() == 0) ||
                (SelectionID.Count() > 1 && SelectedIDs.Count() == 0) ||
                (SelectedSCELL2Bands.Count() > 1 && SelectionSCELL2Band.Count() == 0) ||
                (SelectedSCELL3Bands.Count() > 1 && SelectionSCELL3Band.Count() == 0) ||
                (SelectedSCELL4Bands.Count() > 1 && SelectionSCELL4Band.Count() == 0) ||
                (SelectedSCELL5Bands.Count() > 1 && SelectionSCELL5Band.Count() == 0)
                )
            {
                // Returning here leaves CurrentCases and PluginStatus untouched.
                MessageBox.Show("You have made 0 selections for some of your Victim options, Please make sure atleast one option is selected from every column", "Missing Selections", MessageBoxButton.OK);
                return;
            }
            // The aggressor-1 columns are checked only while their grid is visible, so hidden
            // aggressor columns never block the add.
            if (gridSelectionColumnsAgg1.Visibility == Visibility.Visible && (SelectionAggTech.Count > 1 && SelectedAggTechs.Count() == 0 ||
                SelectionAggBand.Count > 1 && SelectedAggBands.Count() == 0 ||
                SelectionAggBandwidth.Count > 1 && SelectedAggBandwidths.Count() == 0 ||
                SelectionAggActiveSlot.Count > 1 && SelectedAggActiveSlots.Count() == 0 ||
                SelectionAggID.Count > 1 && SelectedAggIDs.Count() == 0 ||
                SelectionPollType.Count > 1 && SelectedPollTypes.Count() == 0
                ))
            {
                MessageBox.Show("You have made 0 selections for some of your Aggressor 1 options, Please make sure atleast one option is selected from every column", "Missing Selections", MessageBoxButton.OK);
                return;
            }
            // ToList makes a separate list, so the RemoveAll calls below narrow this working copy
            // and not UnplannedCases itself.
            List<TestCase> LatestTestCases = UnplannedCases.ToList();

            // Each filter keeps a case only if its field is among the checked items, and it is
            // skipped when nothing is checked. For example, checking only "B3" under aggressor
            // band removes every case whose AggBand is not "B3", and later filters work on what is
            // left.
            if (SelectedAggTechs.Count > 0)
            {
                LatestTestCases.RemoveAll(x => !SelectedAggTechs.Contains(x.AggTech));
            }
            if (SelectedAggBands.Count > 0)
            {
                LatestTestCases.RemoveAll(x => !SelectedAggBands.Contains(x.AggBand));
            }
            if (SelectedChans.Count > 0)
            {
                // The channel selection is matched against the aggressor channel field AggChans.
                LatestTestCases.RemoveAll(x => !SelectedChans.Contains(x.AggChans));
            }
            if (SelectedBandwidths.Count > 0)
            {
                LatestTestCases.RemoveAll(x => !SelectedBandwidths.Contains(x.Bandwidth));
            }
            if (SelectedAggBandwidths.Count > 0)
            {
                LatestTestCases.RemoveAll(x => !SelectedAggBandwidths.Contains(x.AggBandwidth));
            }
            if (SelectedVicTechs.Count > 0)
            {
                LatestTestCases.RemoveAll(x => !SelectedVicTechs.Contains(x.VicTech));
            }
            if (SelectedVicBand.Count > 0)
            {
                LatestTestCases.RemoveAll(x => !SelectedVicBand.Contains(x.VicBand));
            }
            if (SelectedActiveSlots.Count > 0)
            {
                LatestTestCases.RemoveAll(x => !SelectedActiveSlots.Contains(x.ActiveSlot));
            }
            if (SelectedAggActiveSlots.Count > 0)
            {
                LatestTestCases.RemoveAll(x => !SelectedAggActiveSlots.Contains(x.AggActiveSlot));
            }
            if (SelectedIDs.Count > 0)
            {
                LatestTestCases.RemoveAll(x => !SelectedIDs.Contains(x.ID));
            }
            if (SelectedAggIDs.Count > 0)
            {
                LatestTestCases.RemoveAll(x => !SelectedAggIDs.Contains(x.AggID));
            }
            if (SelectedPollTypes.Count > 0)
            {
                LatestTestCases.RemoveAll(x => !SelectedPollTypes.Contains(x.PollType));
            }

            // Applied unconditionally, so only cases whose SelfDesense flag equals the current
            // m_selfDesense setting can be added.
            LatestTestCases.RemoveAll(x => x.SelfDesense != m_selfDesense);

            // The aggressor-2 selections are read after the aggressor-1 filtering, and they are
            // validated below only when the aggressor-2 grid is visible.
            List<string> SelectedAggTechs2 = (from x in SelectionAggTech2 where x.IsChecked == true select x.Item).ToList();
            List<string> SelectedAggBands2 = (from x in SelectionAggBand2 where x.IsChecked == true select x.Item).ToList();
            List<string> SelectedChans2 = (from x in SelectionChan2 where x.IsChecked == true select x.Item).ToList();
            List<string> SelectedBandwidths2 = (from x in SelectionBandwidth2 where x.IsChecked == true select x.Item).ToList();
            List<string> SelectedActiveSlots2 = (from x in SelectionActiveSlot2 where x.IsChecked == true select x.Item).ToList();
            List<string> SelectedIDs2 = (from x in SelectionID2 where x.IsChecked == true select x.Item).ToList();
            List<string> SelectedPollTypes2 = (from x in SelectionPollType2 where x.IsChecked == true select x.Item).ToList();

            if (gridSelectionColumnsAgg2.Visibility == Visibility.Visible && (SelectionAggTech2.Count > 1 && SelectedAggTechs2.Count() == 0 ||
                SelectionAggBand2.Count > 1 && SelectedAggBands2.Count() == 0 ||
                SelectedChans2.Count == 1 ||
                (SelectionBandwidth2.Count > 0 && SelectedBandwidths2.Count() == 0) ||
                (SelectionBandwidth2.Count > 1 && SelectedBandwidths2.Count() == 0) ||
                (SelectionActiveSlot2.Count > 1 && SelectedActiveSlots2.Count() == 0) ||
                (SelectionID2.Count > 1 && SelectedIDs2.Count() == 0) ||
                SelectionPollType2.Count > 1 && SelectedPollTypes2.Count() == 0
                ))
            {
                MessageBox.Show("You have made 0 selections for some of your Aggressor 2 options, Please make sure atleast one option is selected from every column", "Missing Selections", MessageBoxButton.OK);
                return;
            }
            // The aggressor-2 candidates are filtered the same way, with an empty selection
            // leaving that column unfiltered. These cases are used only when the aggressor count
            // is 2 or more.
            List<AggOnlyTestCase> LatestAgg2TestCases = UnplannedAgg2Cases.ToList();
            if (SelectedAggTechs2.Count > 0)
            {
                LatestAgg2TestCases.RemoveAll(x => !SelectedAggTechs2.Contains(x.AggTech));
            }
            if (SelectedAggBands2.Count > 0)
            {
                LatestAgg2TestCases.RemoveAll(x => !SelectedAggBands2.Contains(x.AggBand));
            }
            if (SelectedChans2.Count > 0)
            {
                LatestAgg2TestCases.RemoveAll(x => !SelectedChans2.Contains(x.AggChans));
            }
            if (SelectedBandwidths2.Count > 0)
            {
                LatestAgg2TestCases.RemoveAll(x => !SelectedBandwidths2.Contains(x.Bandwidth));
            }
            if (SelectedActiveSlots2.Count > 0)
            {
                LatestAgg2TestCases.RemoveAll(x => !SelectedActiveSlots2.Contains(x.ActiveSlot));
            }
            if (SelectedIDs2.Count > 0)
            {
                LatestAgg2TestCases.RemoveAll(x => !SelectedIDs2.Contains(x.ID));
            }
            if (SelectedPollTypes2.Count > 0)
            {
                LatestAgg2TestCases.RemoveAll(x => !SelectedPollTypes2.Contains(x.PollType));
            }


            // The aggressor-3 selections mirror the aggressor-2 handling, and the resulting list
            // is used only when the aggressor count exceeds 2.
            List<string> SelectedAggTechs3 = (from x in SelectionAggTech3 where x.IsChecked == true select x.Item).ToList();
            List<string> SelectedAggBands3 = (from x in SelectionAggBand3 where x.IsChecked == true select x.Item).ToList();
            List<string> SelectedChans3 = (from x in SelectionChan3 where x.IsChecked == true select x.Item).ToList();
            List<string> SelectedBandwidths3 = (from x in SelectionBandwidth3 where x.IsChecked == true select x.Item).ToList();
            List<string> SelectedActiveSlots3 = (from x in SelectionActiveSlot3 where x.IsChecked == true select x.Item).ToList();
            List<string> SelectedIDs3 = (from x in SelectionID3 where x.IsChecked == true select x.Item).ToList();
            List<string> SelectedPollTypes3 = (from x in SelectionPollType3 where x.IsChecked == true select x.Item).ToList();
            if (gridSelectionColumnsAgg3.Visibility == Visibility.Visible && (SelectionAggTech3.Count > 1 && SelectedAggTechs3.Count() == 0 ||
                SelectionAggBand3.Count > 1 && SelectedAggBands3.Count() == 0 ||
                SelectedChans3.Count == 1 ||
                (SelectionBandwidth3.Count > 0 && SelectedBandwidths3.Count() == 0) ||
                (SelectionBandwidth3.Count > 1 && SelectedBandwidths3.Count() == 0) ||
                (SelectionActiveSlot3.Count > 1 && SelectedActiveSlots3.Count() == 0) ||
                (SelectionID3.Count > 1 && SelectedIDs3.Count() == 0) ||
                (SelectionPollType3.Count > 1 && SelectedPollTypes3.Count() == 0)
                ))
            {
                MessageBox.Show("You have made 0 selections for some of your Agressor 3 options, Please make sure atleast one option is selected from every column", "Missing Selections", MessageBoxButton.OK);
                return;
            }
            // This is a separate working copy of UnplannedAgg3Cases, so the source list is not
            // narrowed.
            List<AggOnlyTestCase> LatestAgg3TestCases = UnplannedAgg3Cases.ToList();
            if (SelectedAggTechs3.Count > 0)
            {
                LatestAgg3TestCases.RemoveAll(x => !SelectedAggTechs3.Contains(x.AggTech));
            }
            if (SelectedAggBands3.Count > 0)
            {
                LatestAgg3TestCases.RemoveAll(x => !SelectedAggBands3.Contains(x.AggBand));
            }
            if (SelectedChans3.Count > 0)
            {
                LatestAgg3TestCases.RemoveAll(x => !SelectedChans3.Contains(x.AggChans));
            }
            if (SelectedBandwidths3.Count > 0)
            {
                LatestAgg3TestCases.RemoveAll(x => !SelectedBandwidths3.Contains(x.Bandwidth));
            }
            if (SelectedActiveSlots3.Count > 0)
            {
                LatestAgg3TestCases.RemoveAll(x => !SelectedActiveSlots3.Contains(x.ActiveSlot));
            }
            if (SelectedIDs3.Count > 0)
            {
                LatestAgg3TestCases.RemoveAll(x => !SelectedIDs3.Contains(x.ID));
            }
            if (SelectedPollTypes3.Count > 0)
            {
                LatestAgg3TestCases.RemoveAll(x => !SelectedPollTypes3.Contains(x.PollType));
            }

            // New cases go to Cases and repeats found by IsDuplicateCase go to duplicateList.
            // Which list a case ends up in decides the prompt and the status text below.
            List<TestCase> Cases = new List<TestCase>();

            List<TestCase> duplicateList = new List<TestCase>();
            foreach (TestCase transCaseTemp in LatestTestCases)
            {
                // The code works on a clone, not the entry from UnplannedCases, so the plan and
                // form settings written below stay off the unplanned list.
                TestCase transCase = transCaseTemp.Clone();

                // The aggressor RB settings are copied only for an aggressor tech that is exactly
                // "LTE" or contains "5G". Other techs keep whatever RB values the clone carried.
                if (transCase.AggTech.Equals("LTE") || transCase.AggTech.Contains("5G"))
                {
                    transCase.NumRBs1 = CurrentPlan.NumRBs1;
                    transCase.StartRBs1 = CurrentPlan.StartRBs1;
                }
                // The same rule applies to the victim: the victim RB range and the MIMO flag come
                // from the plan only for LTE or 5G victims.
                if (transCase.VicTech.Equals("LTE") || transCase.VicTech.Contains("5G"))
                {
                    transCase.NumRBs = CurrentPlan.NumRBs;
                    transCase.StartRBs = CurrentPlan.StartRBs;
                    transCase.dl_mimo_c1 = CurrentPlan.IsMIMO;
                }
                // Every case in this batch gets the same secondary-cell band, band ID and
                // channels, taken from the single bands chosen above.
                transCase.SCELL2BandID = SelectedSCELL2BandID;
                transCase.SCELL2Band = SelectedSCELL2Band;
                transCase.SCELL2Chans = SelectedSCELL2Chans;
                transCase.SCELL3BandID = SelectedSCELL3BandID;
                transCase.SCELL3Band = SelectedSCELL3Band;
                transCase.SCELL3Chans = SelectedSCELL3Chans;
                transCase.SCELL4BandID = SelectedSCELL4BandID;
                transCase.SCELL4Band = SelectedSCELL4Band;
                transCase.SCELL4Chans = SelectedSCELL4Chans;
                transCase.SCELL5BandID = SelectedSCELL5BandID;
                transCase.SCELL5Band = SelectedSCELL5Band;
                transCase.SCELL5Chans = SelectedSCELL5Chans;
                transCase.SCELL6BandID = SelectedSCELL6BandID;
                transCase.SCELL6Band = SelectedSCELL6Band;
                transCase.SCELL6Chans = SelectedSCELL6Chans;
                transCase.SCELL7BandID = SelectedSCELL7BandID;
                transCase.SCELL7Band = SelectedSCELL7Band;
                transCase.SCELL7Chans = SelectedSCELL7Chans;
                // These plan-wide settings (voltage, beams, per-carrier MIMO, RB ranges and victim
                // Tx flags) are copied onto each case, so a later edit to the plan does not reach
                // cases already added.
                transCase.Voltage = CurrentPlan.Voltage;
                transCase.JammerScan = checkBoxJammerScan.IsChecked.Value;
                transCase.IsMIMO = currentPlan.IsMIMO;
                transCase.BeamId = currentPlan.BeamId;
                transCase.BeamID_Agg = currentPlan.AggrBeamId;
                transCase.dl_mimo_agg = currentPlan.IsAggrMIMO;
                transCase.BeamID_c1 = currentPlan.BeamID_c1;
                transCase.BeamID_c2 = currentPlan.BeamID_c2;
                transCase.BeamID_c3 = currentPlan.BeamID_c3;
                transCase.BeamID_c4 = currentPlan.BeamID_c4;
                transCase.BeamID_c5 = currentPlan.BeamID_c5;
                transCase.dl_mimo_c1 = currentPlan.dl_mimo_c1;
                transCase.dl_mimo_c2 = currentPlan.dl_mimo_c2;
                transCase.dl_mimo_c3 = currentPlan.dl_mimo_c3;
                transCase.dl_mimo_c4 = currentPlan.dl_mimo_c4;
                transCase.dl_mimo_c5 = currentPlan.dl_mimo_c5;
                transCase.StartRBs_C2 = currentPlan.StartRBs_c2;
                transCase.StartRBs_C3 = currentPlan.StartRBs_c3;
                transCase.StartRBs_C4 = currentPlan.StartRBs_c4;
                transCase.StartRBs_C5 = currentPlan.StartRBs_c5;
                transCase.NumRBs_C2 = currentPlan.NumRBs_c2;
                transCase.NumRBs_C3 = currentPlan.NumRBs_c3;
                transCase.NumRBs_C4 = currentPlan.NumRBs_c4;
                transCase.NumRBs_C5 = currentPlan.NumRBs_c5;
                transCase.VictimTx_c1 = currentPlan.VictimTx_c1;
                transCase.VictimTx_c2 = currentPlan.VictimTx_c2;
                transCase.VictimTx_c3 = currentPlan.VictimTx_c3;
                transCase.VictimTx_c4 = currentPlan.VictimTx_c4;
                transCase.VictimTx_c5 = currentPlan.VictimTx_c5;
                // The subscription ID is stored as a string, "1" when the MSIM box is checked and
                // "0" otherwise.
                transCase.SubId_Victim = checkBoxMSIM.IsChecked.Value ? "1" : "0";
                transCase.RefScanOnly = m_refScanOnly;
                // The victim Tx checkbox counts only while it is visible. When it is hidden,
                // VictimTx is forced to false whatever its checked state.
                if (checkBoxVictimTx.IsVisible)
                {
                    transCase.VictimTx = checkBoxVictimTx.IsChecked.Value;
                }
                else
                {
                    transCase.VictimTx = false;
                }

                // The combo box text is compared exactly, so any text other than the power supply
                // label, including an empty one, selects Battery.
                if (DevicePowerTypeComboBox.Text == "Power Supply(GPIB)")
                {
                    transCase.DevicePowerType = DevicePowerTypeEnum.PowerSupply;
                }
                else
                {
                    transCase.DevicePowerType = DevicePowerTypeEnum.Battery;
                }
                // "MSM/MDM" and "Fusion" are matched exactly and everything else becomes APQ. The
                // diagnostic port hardware ID is stored only for Fusion devices.
                if (DeviceTypeComboBox.Text == "MSM/MDM")
                {
                    transCase.TargetDeviceType = TargetDeviceTypeEnum.MSM_MDM;
                }
                else if (DeviceTypeComboBox.Text == "Fusion")
                {
                    transCase.TargetDeviceType = TargetDeviceTypeEnum.Fusion;
                    transCase.DiagPortHWId = textBoxHWId.Text;
                }
                else
                {
                    transCase.TargetDeviceType = TargetDeviceTypeEnum.APQ;
                }
                // "Mean" and "95thPercentile" are matched exactly, and any other averaging text
                // falls through to Max.
                if (AveragingTypeComboBox.Text == "Mean")
                {
                    transCase.MeasAveragingType = MeasAveragingTypeEnum.Mean;
                }

                else if (AveragingTypeComboBox.Text == "95thPercentile")
                {
                    transCase.MeasAveragingType = MeasAveragingTypeEnum.Percentile_95th;
                }
                else
                {
                    transCase.MeasAveragingType = MeasAveragingTypeEnum.Max;
                }
                // A checked box selects the RF FTM API; an unchecked or indeterminate box selects
                // Legacy.
                if (checkBoxFTMAPIType.IsChecked == true)
                {
                    transCase.FTMAPIType = FTMAPI.RFFTM;
                }
                else
                {
                    transCase.FTMAPIType = FTMAPI.Legacy;
                }
                transCase.ULCACarriers = ULCACarriers;

                // If the combo text does not parse, TryParse sets AggCount to 0, which takes the
                // single-aggressor path just like 1 does.
                int AggCount = 1;
                int.TryParse(AggCountcomboBox.Text, out AggCount);
                // With fewer than two aggressors the case is finished as is and sorted into Cases
                // or duplicateList.
                if (AggCount < 2 )
                {
                    if (IsDuplicateCase(transCase))
                    {
                        duplicateList.Add(transCase);
                    }
                    else
                    {
                        Cases.Add(transCase);
                    }
                }
                else
                {
                    // With two or more aggressors the case is multiplied by every filtered
                    // aggressor-2 case. An empty aggressor-2 list therefore produces no cases from
                    // this victim case. For example, 4 base cases, 3 aggressor-2 cases and 2
                    // aggressor-3 cases with AggCount 3 give 4 × 3 × 2 = 24 cases.
                    foreach (AggOnlyTestCase Aggressor2TestCase in LatestAgg2TestCases)
                    {
                        // Each pairing gets its own clone, so the aggressor-2 fields set on one
                        // pairing are not shared with the others built from the same base case.
                        TestCase transCaseAgg2 = transCase.Clone();
                        transCaseAgg2.AggTech2 = Aggressor2TestCase.AggTech;
                        transCaseAgg2.AggBand2 = Aggressor2TestCase.AggBand;
                        transCaseAgg2.AggChans2 = Aggressor2TestCase.AggChans;
                        transCaseAgg2.AggBandID2 = Aggressor2TestCase.AggBandID;
                        transCaseAgg2.Bandwidth2 = Aggressor2TestCase.Bandwidth;
                        transCaseAgg2.BandwidthID2 = Aggressor2TestCase.BandwidthID;
                        transCaseAgg2.ID2 = Aggressor2TestCase.ID;
                        transCaseAgg2.ActiveSlot2 = Aggressor2TestCase.ActiveSlot;
                        transCaseAgg2.PollType2 = Aggressor2TestCase.PollType;
                        // Unlike aggressor 1, aggressor 2 takes plan RB values only when its tech
                        // is exactly "LTE", and not for 5G.
                        if (transCaseAgg2.AggTech2.Equals("LTE"))
                        {
                            transCaseAgg2.NumRBs2 = CurrentPlan.NumRBs2;
                            transCaseAgg2.StartRBs2 = CurrentPlan.StartRBs2;
                        }
                        // With a count above 2, only the three-aggressor combinations are kept;
                        // the two-aggressor case built here serves as the template for them.
                        if (AggCount > 2)
                        {
                            foreach (AggOnlyTestCase Aggressor3TestCase in LatestAgg3TestCases)
                            {
                                TestCase transCaseAgg3 = transCaseAgg2.Clone();
                                transCaseAgg3.AggTech3 = Aggressor3TestCase.AggTech;
                                transCaseAgg3.AggBand3 = Aggressor3TestCase.AggBand;
                                transCaseAgg3.AggChans3 = Aggressor3TestCase.AggChans;
                                transCaseAgg3.AggBandID3 = Aggressor3TestCase.AggBandID;
                                transCaseAgg3.Bandwidth3 = Aggressor3TestCase.Bandwidth;
                                transCaseAgg3.BandwidthID3 = Aggressor3TestCase.BandwidthID;
                                transCaseAgg3.ActiveSlot3 = Aggressor3TestCase.ActiveSlot;
                                transCaseAgg3.ID3 = Aggressor3TestCase.ID;
                                transCaseAgg3.PollType3 = Aggressor3TestCase.PollType;
                                // Aggressor-3 RB values also come from the plan only for an exact
                                // "LTE" tech.
                                if (transCaseAgg3.AggTech3.Equals("LTE"))
                                {
                                    transCaseAgg3.NumRBs3 = CurrentPlan.NumRBs3;
                                    transCaseAgg3.StartRBs3 = CurrentPlan.StartRBs3;
                                }

                                // Duplicate checking happens at the deepest level built, so only
                                // complete combinations are compared.
                                if (IsDuplicateCase(transCaseAgg3))
                                {
                                    duplicateList.Add(transCaseAgg3);
                                }
                                else
                                {
                                    Cases.Add(transCaseAgg3);
                                }
                            }
                        }
                        else
                        {
                            if (IsDuplicateCase(transCaseAgg2))
                            {
                                duplicateList.Add(transCaseAgg2);
                            }
                            else
                            {
                                Cases.Add(transCaseAgg2);
                            }
                        }
                    }
                }                
            }
            // Yes adds the duplicates too, and No keeps only the new cases. On No, duplicateList
            // stays filled and is reported as ignored in the status. Cancel aborts before anything
            // reaches CurrentCases.
            if (duplicateList.Count > 0)
            {
                MessageBoxResult msgRes = MessageBox.Show($"Your selection contains {duplicateList.Count} duplicate cases. Are you sure you want to add duplicate cases? (If you choose no, only the new cases will be added)",
                    "Warning", MessageBoxButton.YesNoCancel);
                if (msgRes == MessageBoxResult.Yes)
                {
                    Cases.AddRange(duplicateList);
                    // The list is emptied after the duplicates are accepted so the status text
                    // does not report them as ignored.
                    duplicateList = new List<TestCase>();

                }
                else if (msgRes == MessageBoxResult.Cancel)
                {
                    PluginStatus = "No cases added, user cancelled operation.";
                    return;
                }
            }

            // These are self-desense cases that are cleared but not added to CurrentCases. They
            // are counted only for the warning below.
            List<TestCase> heldBackCases = new List<TestCase>();

            foreach (TestCase Case in Cases)
            {
                // Self-desense cases have their aggressor tech and aggressor-1 RB range blanked
                // before being added, since such a case has no separate aggressor.
                if (Case.SelfDesense)
                {
                    // While self-desense is on without RefScan only, a victim tech that
                    // TreeOptions doesn't allow to transmit is held back in heldBackCases instead of
                    // being added.
                    if (m_selfDesense && !m_refScanOnly && !TreeOptions.IsTxAllowedForVictim(Case.VicTech))
                    {
                        Case.AggTech = "";
                        Case.StartRBs1 = "";
                        Case.NumRBs1 = "";
                        heldBackCases.Add(Case);
                        continue;
                    }
                    Case.AggTech = "";
                    Case.StartRBs1 = "";
                    Case.NumRBs1 = "";
                }
                // Cases are appended to CurrentCases here, in the order they were built.
                CurrentCases.Add(Case);
            }
            // The status describes only the first case in Cases, even if that case was held back.
            // For example, aggressor band "B1" against victim "B3" with aggressor-2 "B7" reads
            // "Added test case:B7+B1 vs B3.".
            string status = "No test case added.";
            if (Cases.Count > 0)
            {
                status = Cases[0].AggBand + " vs " + Cases[0].VicBand + ".";
                // The aggressor-2 and aggressor-3 bands are prepended only when their tech fields
                // are non-empty, with aggressor 3 placed furthest left.
                if (Cases[0].AggTech2 != string.Empty)
                {
                    status = Cases[0].AggBand2 + "+" + status;
                }
                if (Cases[0].AggTech3 != string.Empty)
                {
                    status = Cases[0].AggBand3 + "+" + status;
                }
                status = "Added test case:" + status;
            }
            // PluralString builds the count phrase for the duplicates left out when the user chose
            // No.
            if (duplicateList.Count > 0) status = status + " " + PluralString(duplicateList.Count, "duplicate case") + " ignored.";
            // When cases were held back, the status is replaced entirely by the warning text,
            // which is both shown in a message box and kept as the plugin status.
            if (heldBackCases.Count > 0)
            {
                status = PluralString(heldBackCases.Count, "case") + " not added. 'Self Desense' is not a valid test case for WLAN,BT,FM and GNSS victims. If you wish to perform victim Rx Only Sweep, Please select both 'Self Desense' AND 'RefScan only' check box for these cases";
                MessageBox.Show(status);
            }

            PluginStatus = status;
            // IdentifyDuplicateCases runs only after CurrentCases has its new entries, so the
            // added cases are included in that pass.
            IdentifyDuplicateCases();
        }
    }
}
