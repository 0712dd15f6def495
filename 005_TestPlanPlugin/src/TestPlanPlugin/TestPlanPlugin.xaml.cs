/*
 * Narrows the filter checkbox lists that pick unplanned test cases, so that each list offers only
 * the values still reachable under the boxes checked in the other lists. UpdateSelectionBoxes
 * takes a snapshot of every list's checked items, rebuilds each property's values through
 * GetFilteredPropertyValues, and sets the secondary-cell band lists from their own checks or from
 * CABands. It then writes the results back with UpdateFilter and raises PropertyChanged so the
 * bound lists refresh. The second and third aggressor lists go through UpdateAggOnlySelectionBoxes
 * instead. UpdateNumRBs and UpdateNumRBs1 set the plan's resource-block counts when exactly one
 * bandwidth remains.
 */
using System;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Documents;
using System.Windows.Markup;
using System.ComponentModel;
using System.Windows.Threading;

namespace TestPlanPlugin
{
    public partial class TestPlanPlugin : UserControl, INotifyPropertyChanged
    {
        /// <summary>
        /// Rebuilds every main filter list from UnplannedCases and the current checks, and hides or
        /// limits the secondary-cell band lists. It also refreshes both resource-block counts on
        /// CurrentPlan.
        /// </summary>
        private void UpdateSelectionBoxes()
        {
            // Each GetFilteredPropertyValues call below receives its own list copied from this
            // one, so no call sees another call's changes.
            List<TestCase> filteredCases = UnplannedCases.ToList();

            // Checked items are read from every list before any list is rebuilt. This way all
            // twelve properties are narrowed against the same selection, whatever order they are
            // processed in.
            List<string> filterAggTech = SelectionAggTech.Where(x => x.IsChecked).Select(x => x.Item).ToList();
            List<string> filterAggBand = SelectionAggBand.Where(x => x.IsChecked).Select(x => x.Item).ToList();
            List<string> filterChan = SelectionChan.Where(x => x.IsChecked).Select(x => x.Item).ToList();
            List<string> filterBandwidth = SelectionBandwidth.Where(x => x.IsChecked).Select(x => x.Item).ToList();
            List<string> filterAggBandwidth = SelectionAggBandwidth.Where(x => x.IsChecked).Select(x => x.Item).ToList();
            List<string> filterVicTech = SelectionVicTech.Where(x => x.IsChecked).Select(x => x.Item).ToList();
            List<string> filterVicBand = SelectionVicBand.Where(x => x.IsChecked).Select(x => x.Item).ToList();
            List<string> filterActiveSlot = SelectionActiveSlot.Where(x => x.IsChecked).Select(x => x.Item).ToList();
            List<string> filterAggActiveSlot = SelectionAggActiveSlot.Where(x => x.IsChecked).Select(x => x.Item).ToList();
            List<string> filterID = SelectionID.Where(x => x.IsChecked).Select(x => x.Item).ToList();
            List<string> filterAggID = SelectionAggID.Where(x => x.IsChecked).Select(x => x.Item).ToList();
            List<string> filterPollType = SelectionPollType.Where(x => x.IsChecked).Select(x => x.Item).ToList();
            // The secondary-cell band checks are not passed to GetFilteredPropertyValues. They
            // only limit their own lists further down.
            List<string> filterSCELL2Band = SelectionSCELL2Band.Where(x => x.IsChecked).Select(x => x.Item).ToList();
            List<string> filterSCELL3Band = SelectionSCELL3Band.Where(x => x.IsChecked).Select(x => x.Item).ToList();
            List<string> filterSCELL4Band = SelectionSCELL4Band.Where(x => x.IsChecked).Select(x => x.Item).ToList();
            List<string> filterSCELL5Band = SelectionSCELL5Band.Where(x => x.IsChecked).Select(x => x.Item).ToList();

            List<string> aggTechValues = UnplannedCases.Select(x => x.AggTech).Where(x => x != string.Empty).Distinct().ToList();
            List<string> vicTechValues = UnplannedCases.Select(x => x.VicTech).Where(x => x != string.Empty).Distinct().ToList();
            List<string> vicBandValues = UnplannedCases.Select(x => x.VicBand).Where(x => x != string.Empty).Distinct().ToList();
            List<string> aggBandValues = UnplannedCases.Select(x => x.AggBand).Where(x => x != string.Empty).Distinct().ToList();
            List<string> chanValues = UnplannedCases.Select(x => x.AggChans).Where(x => x != string.Empty).Distinct().ToList();
            List<string> bandwidthValues = UnplannedCases.Select(x => x.Bandwidth).Where(x => x != string.Empty).Distinct().ToList();
            List<string> aggBandwidthValues = UnplannedCases.Select(x => x.AggBandwidth).Where(x => x != string.Empty).Distinct().ToList();
            List<string> activeSlotValues = UnplannedCases.Select(x => x.ActiveSlot).Where(x => x != string.Empty).Distinct().ToList();
            List<string> aggActiveSlotValues = UnplannedCases.Select(x => x.AggActiveSlot).Where(x => x != string.Empty).Distinct().ToList();
            List<string> idValues = UnplannedCases.Select(x => x.ID).Where(x => x != string.Empty).Distinct().ToList();
            List<string> aggIDValues = UnplannedCases.Select(x => x.AggID).Where(x => x != string.Empty).Distinct().ToList();
            List<string> pollTypeValues = UnplannedCases.Select(x => x.PollType).Where(x => x != string.Empty).Distinct().ToList();

            List<string> updateAggTech = new List<string>();
            List<string> updateAggBand = new List<string>();
            List<string> updateChan = new List<string>();
            List<string> updateBandwidth = new List<string>();
            List<string> updateAggBandwidth = new List<string>();
            List<string> updateVicTech = new List<string>();
            List<string> updateVicBand = new List<string>();
            List<string> updateActiveSlot = new List<string>();
            List<string> updateAggActiveSlot = new List<string>();
            List<string> updateID = new List<string>();
            List<string> updateAggID = new List<string>();
            List<string> updatePollType = new List<string>();

            // Each property is recomputed from the case copy and all twelve checked lists, in the
            // same argument order on every call. Empty strings and duplicates are then dropped
            // before the result replaces the value list.
            updateAggTech = GetFilteredPropertyValues(FilterProperty.AggTech, filteredCases.ToList(),
                filterAggTech, filterVicTech, filterVicBand, filterAggBand, filterChan, filterBandwidth, filterAggBandwidth,
                filterActiveSlot, filterAggActiveSlot, filterID, filterAggID, filterPollType);
            aggTechValues = updateAggTech.Where(x => x != string.Empty).Distinct().ToList();
            
            updateVicTech = GetFilteredPropertyValues(FilterProperty.VicTech, filteredCases.ToList(),
                filterAggTech, filterVicTech, filterVicBand, filterAggBand, filterChan, filterBandwidth, filterAggBandwidth,
                filterActiveSlot, filterAggActiveSlot, filterID, filterAggID, filterPollType);
            vicTechValues = updateVicTech.Where(x => x != string.Empty).Distinct().ToList();

            updateVicBand = GetFilteredPropertyValues(FilterProperty.VicBand, filteredCases.ToList(),
                filterAggTech, filterVicTech, filterVicBand, filterAggBand, filterChan, filterBandwidth, filterAggBandwidth,
                filterActiveSlot, filterAggActiveSlot, filterID, filterAggID, filterPollType);
            vicBandValues = updateVicBand.Where(x => x != string.Empty).Distinct().ToList();

            updateAggBand = GetFilteredPropertyValues(FilterProperty.AggBand, filteredCases.ToList(),
                filterAggTech, filterVicTech, filterVicBand, filterAggBand, filterChan, filterBandwidth, filterAggBandwidth,
                filterActiveSlot, filterAggActiveSlot, filterID, filterAggID, filterPollType);
            aggBandValues = updateAggBand.Where(x => x != string.Empty).Distinct().ToList();

            updateChan = GetFilteredPropertyValues(FilterProperty.Chan, filteredCases.ToList(),
                filterAggTech, filterVicTech, filterVicBand, filterAggBand, filterChan, filterBandwidth, filterAggBandwidth,
                filterActiveSlot, filterAggActiveSlot, filterID, filterAggID, filterPollType);
            chanValues = updateChan.Where(x => x != string.Empty).Distinct().ToList();

            updateBandwidth = GetFilteredPropertyValues(FilterProperty.Bandwidth, filteredCases.ToList(),
                filterAggTech, filterVicTech, filterVicBand, filterAggBand, filterChan, filterBandwidth, filterAggBandwidth,
                filterActiveSlot, filterAggActiveSlot, filterID, filterAggID, filterPollType);
            bandwidthValues = updateBandwidth.Where(x => x != string.Empty).Distinct().ToList();

            updateAggBandwidth = GetFilteredPropertyValues(FilterProperty.AggBandwidth, filteredCases.ToList(),
                filterAggTech, filterVicTech, filterVicBand, filterAggBand, filterChan, filterBandwidth, filterAggBandwidth,
                filterActiveSlot, filterAggActiveSlot, filterID, filterAggID, filterPollType);
            aggBandwidthValues = updateAggBandwidth.Where(x => x != string.Empty).Distinct().ToList();

            updateActiveSlot = GetFilteredPropertyValues(FilterProperty.ActiveSlot, filteredCases.ToList(),
                filterAggTech, filterVicTech, filterVicBand, filterAggBand, filterChan, filterBandwidth, filterAggBandwidth,
                filterActiveSlot, filterAggActiveSlot, filterID, filterAggID, filterPollType);
            activeSlotValues = updateActiveSlot.Where(x => x != string.Empty).Distinct().ToList();

            updateAggActiveSlot = GetFilteredPropertyValues(FilterProperty.AggActiveSlot, filteredCases.ToList(),
                filterAggTech, filterVicTech, filterVicBand, filterAggBand, filterChan, filterBandwidth, filterAggBandwidth,
                filterActiveSlot, filterAggActiveSlot, filterID, filterAggID, filterPollType);
            aggActiveSlotValues = updateAggActiveSlot.Where(x => x != string.Empty).Distinct().ToList();

            updateID = GetFilteredPropertyValues(FilterProperty.ID, filteredCases.ToList(),
                filterAggTech, filterVicTech, filterVicBand, filterAggBand, filterChan, filterBandwidth, filterAggBandwidth,
                filterActiveSlot, filterAggActiveSlot, filterID, filterAggID, filterPollType);
            idValues = updateID.Where(x => x != string.Empty).Distinct().ToList();

            updateAggID = GetFilteredPropertyValues(FilterProperty.AggID, filteredCases.ToList(),
                filterAggTech, filterVicTech, filterVicBand, filterAggBand, filterChan, filterBandwidth, filterAggBandwidth,
                filterActiveSlot, filterAggActiveSlot, filterID, filterAggID, filterPollType);
            aggIDValues = updateAggID.Where(x => x != string.Empty).Distinct().ToList();

            updatePollType = GetFilteredPropertyValues(FilterProperty.PollType, filteredCases.ToList(),
                filterAggTech, filterVicTech, filterVicBand, filterAggBand, filterChan, filterBandwidth, filterAggBandwidth,
                filterActiveSlot, filterAggActiveSlot, filterID, filterAggID, filterPollType);
            pollTypeValues = updatePollType.Where(x => x != string.Empty).Distinct().ToList();

            // Each secondary-cell list keeps just its checked bands if any are checked, otherwise
            // it offers every band in CABands. For example, with only B3 checked the list stays
            // [B3], and with nothing checked it gets all of CABands.
            List<string> scell2GroupsMAX = new List<string>();
            if (filterSCELL2Band.Count > 0)
            {
                // This list came from ToList on the checked items, so a Clear further down does
                // not touch SelectionSCELL2Band itself.
                scell2GroupsMAX = filterSCELL2Band;
            }
            else
            {
                // A copy is taken so that the Clear further down empties only this list and leaves
                // CABands intact.
                scell2GroupsMAX = CABands.ToList();
            }

            List<string> scell3GroupsMAX = new List<string>();
            if (filterSCELL3Band.Count > 0)
            {
                scell3GroupsMAX = filterSCELL3Band;
            }
            else
            {
                scell3GroupsMAX = CABands.ToList();
            }

            List<string> scell4GroupsMAX = new List<string>();
            if (filterSCELL4Band.Count > 0)
            {
                scell4GroupsMAX = filterSCELL4Band;
            }
            else
            {
                scell4GroupsMAX = CABands.ToList();
            }

            List<string> scell5GroupsMAX = new List<string>();
            if (filterSCELL5Band.Count > 0)
            {
                scell5GroupsMAX = filterSCELL5Band;
            }
            else
            {
                scell5GroupsMAX = CABands.ToList();
            }

            // SelectedItem must be non-null here, because ToString is called on it directly.
            if (!(TestCaseTypeSelectcomboBox.SelectedItem.ToString().Contains("MultiTechCA")))
            {

                // The branch is taken when exactly one aggressor tech or exactly one victim tech
                // is checked and that value is not "LTE". For example, aggressor {NR} hides the
                // lists, aggressor {LTE, NR} does not (count is 2), and nothing checked does not.
                if ((filterAggTech.Count == 1 && !filterAggTech[0].Equals("LTE")) || (filterVicTech.Count == 1 && !filterVicTech[0].Equals("LTE")))
                {
                    itemsControlSCELL2Band.Visibility = System.Windows.Visibility.Collapsed;
                    labelSCELL2Band.Visibility = System.Windows.Visibility.Collapsed;
                    // Clearing the list makes UpdateFilter further down receive an empty list for
                    // SCELL2 and SCELL3. SCELL4 and SCELL5 are not cleared or hidden by this
                    // branch.
                    scell2GroupsMAX.Clear();
                    itemsControlSCELL3Band.Visibility = System.Windows.Visibility.Collapsed;
                    labelSCELL3Band.Visibility = System.Windows.Visibility.Collapsed;
                    scell3GroupsMAX.Clear();
                }
            }

            // The victim bandwidths feed NumRBs and the aggressor bandwidths feed NumRBs1. Both
            // use the narrowed values, so a count is only fixed once a single bandwidth remains.
            UpdateNumRBs(bandwidthValues);
            UpdateNumRBs1(aggBandwidthValues);

            // Each narrowed value list is written into its bound collection. The third argument is
            // passed as false on every call in this method.
            UpdateFilter(aggTechValues, SelectionAggTech, false);
            UpdateFilter(aggBandValues, SelectionAggBand, false);
            UpdateFilter(chanValues, SelectionChan, false);
            UpdateFilter(bandwidthValues, SelectionBandwidth, false);
            UpdateFilter(aggBandwidthValues, SelectionAggBandwidth, false);
            UpdateFilter(vicTechValues, SelectionVicTech, false);
            UpdateFilter(vicBandValues, SelectionVicBand, false);
            UpdateFilter(activeSlotValues, SelectionActiveSlot, false);
            UpdateFilter(aggActiveSlotValues, SelectionAggActiveSlot, false);
            UpdateFilter(idValues, SelectionID, false);
            UpdateFilter(aggIDValues, SelectionAggID, false);
            UpdateFilter(pollTypeValues, SelectionPollType, false);

            // With a MultiTechCA type selected, the four secondary-cell lists are left as they
            // are.
            if (!(TestCaseTypeSelectcomboBox.SelectedItem.ToString().Contains("MultiTechCA")))
            {
                UpdateFilter(scell2GroupsMAX, SelectionSCELL2Band, false);
                UpdateFilter(scell3GroupsMAX, SelectionSCELL3Band, false);
                UpdateFilter(scell4GroupsMAX, SelectionSCELL4Band, false);
                UpdateFilter(scell5GroupsMAX, SelectionSCELL5Band, false);
            }

            // Notifications are raised by property name so the bound item controls re-read their
            // collections.
            OnPropertyChanged("SelectionAggTech");
            OnPropertyChanged("SelectionAggBand");
            OnPropertyChanged("SelectionChan");
            OnPropertyChanged("SelectionBandwidth");
            OnPropertyChanged("SelectionVicTech");
            OnPropertyChanged("SelectionVicBand");
            OnPropertyChanged("SelectionActiveSlot");
            OnPropertyChanged("SelectionAggActiveSlot");
            OnPropertyChanged("SelectionID");
            OnPropertyChanged("SelectionAggID");
            OnPropertyChanged("SelectionPollType");
            OnPropertyChanged("SelectionSCELL2Band");
            OnPropertyChanged("SelectionSCELL3Band");
            OnPropertyChanged("SelectionSCELL4Band");
            OnPropertyChanged("SelectionSCELL5Band");
        }

        /// <summary>
        /// The second and third aggressors' lists, narrowed over their own cases in the same way.
        /// </summary>
        private void UpdateSelectionBoxes2()
        {
            // The lists must be given in the order tech, band, channels, bandwidth, active slot,
            // ID, poll type, because UpdateAggOnlySelectionBoxes pairs each position with the
            // getter at the same index.
            UpdateAggOnlySelectionBoxes(UnplannedAgg2Cases, SelectionAggTech2, SelectionAggBand2, SelectionChan2, SelectionBandwidth2, SelectionActiveSlot2, SelectionID2, SelectionPollType2);
        }

        private void UpdateSelectionBoxes3()
        {
            // Same list order as UpdateSelectionBoxes2, applied to the third aggressor's cases and
            // lists.
            UpdateAggOnlySelectionBoxes(UnplannedAgg3Cases, SelectionAggTech3, SelectionAggBand3, SelectionChan3, SelectionBandwidth3, SelectionActiveSlot3, SelectionID3, SelectionPollType3);
        }

        /// <summary>
        /// Each list (tech, band, channels, bandwidth, active slot, ID, poll type) keeps the values
        /// found among the cases that match the checked boxes of every other list.
        /// </summary>
        private void UpdateAggOnlySelectionBoxes(IEnumerable<AggOnlyTestCase> cases, params ObservableCollection<CheckedListBoxItem>[] lists)
        {
            // values[j] reads the field that lists[j] filters on. Passing more than seven lists
            // would index past the end of this array.
            Func<AggOnlyTestCase, string>[] values = { x => x.AggTech, x => x.AggBand, x => x.AggChans, x => x.Bandwidth, x => x.ActiveSlot, x => x.ID, x => x.PollType };
            // All checked items are captured before any list is updated, so later UpdateFilter
            // calls cannot change the constraints used for earlier lists.
            List<string>[] checkedItems = lists.Select(list => list.Where(x => x.IsChecked).Select(x => x.Item).ToList()).ToArray();
            for (int i = 0; i < lists.Length; i++)
            {
                // A case matches when every other list either has nothing checked or has its value
                // for that field checked, and list i's own checks are ignored. For example, with
                // tech {LTE} checked and no band checked, the band list gets the bands of LTE
                // cases, while the tech list still gets the techs of all cases.
                var matching = cases.Where(c => Enumerable.Range(0, lists.Length).All(j => j == i || checkedItems[j].Count == 0 || checkedItems[j].Contains(values[j](c))));
                // The query is materialised by ToList inside this iteration. This matters because
                // the lambda captures the loop variable i, which would otherwise have moved on
                // before evaluation.
                UpdateFilter(matching.Select(values[i]).Where(x => x != string.Empty).Distinct().ToList(), lists[i], false);
            }
        }

        /// <summary>
        /// Sets CurrentPlan.NumRBs from the victim bandwidth values: a fixed count when exactly one
        /// value remains, and 50 otherwise.
        /// </summary>
        private void UpdateNumRBs(List<string> bandWidths)
        {
            if (bandWidths.Count == 1)
            {
                // The tests run widest first, and that order matters: "15M" also contains "5M", so
                // testing "5M" earlier would give 25 instead of 75. A single value that matches no
                // pattern leaves NumRBs unchanged.
                if (bandWidths[0].IndexOf("20M") >= 0)
                {
                    // The string counts follow the LTE resource-block table, for example 20 MHz
                    // gives 100 and 10 MHz gives 50.
                    CurrentPlan.NumRBs = "100";
                }
                else if (bandWidths[0].IndexOf("15M") >= 0)
                {
                    CurrentPlan.NumRBs = "75";
                }
                else if (bandWidths[0].IndexOf("10M") >= 0)
                {
                    CurrentPlan.NumRBs = "50";
                }
                else if (bandWidths[0].IndexOf("5M") >= 0)
                {
                    CurrentPlan.NumRBs = "25";
                }
                else if (bandWidths[0].IndexOf("3M") >= 0)
                {
                    CurrentPlan.NumRBs = "15";
                }
                else if (bandWidths[0].IndexOf("1P4M") >= 0)
                {
                    CurrentPlan.NumRBs = "6";
                }
            }
            else
            {
                // Both an empty list and several remaining bandwidths fall back to "50".
                CurrentPlan.NumRBs = "50";
            }

            // CurrentPlan is mutated in place, so the notification is raised here by name for
            // bindings on it to re-read NumRBs.
            OnPropertyChanged("CurrentPlan");
        }

        /// <summary>
        /// Uses the same mapping and order as UpdateNumRBs, but writes NumRBs1 from the aggressor
        /// bandwidth values.
        /// </summary>
        private void UpdateNumRBs1(List<string> bandWidths)
        {
            // A single value such as "15M" gives "75". Zero values or more than one value fall to
            // the "50" branch.
            if (bandWidths.Count == 1)
            {
                if (bandWidths[0].IndexOf("20M") >= 0)
                {
                    CurrentPlan.NumRBs1 = "100";
                }
                else if (bandWidths[0].IndexOf("15M") >= 0)
                {
                    CurrentPlan.NumRBs1 = "75";
                }
                else if (bandWidths[0].IndexOf("10M") >= 0)
                {
                    CurrentPlan.NumRBs1 = "50";
                }
                else if (bandWidths[0].IndexOf("5M") >= 0)
                {
                    CurrentPlan.NumRBs1 = "25";
                }
                else if (bandWidths[0].IndexOf("3M") >= 0)
                {
                    CurrentPlan.NumRBs1 = "15";
                }
                else if (bandWidths[0].IndexOf("1P4M") >= 0)
                {
                    CurrentPlan.NumRBs1 = "6";
                }
            }
            else
            {
                CurrentPlan.NumRBs1 = "50";
            }

            // Raised for the same reason as in UpdateNumRBs, so bindings pick up the new NumRBs1.
            OnPropertyChanged("CurrentPlan");
        }
    }
}
