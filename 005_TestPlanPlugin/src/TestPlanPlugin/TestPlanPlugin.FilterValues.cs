/*
 * Computes which values of one chosen test-case property can still be offered in a filter, given
 * what is already selected in the other filters. GetFilteredPropertyValues first narrows the
 * unplanned cases by most of the selection lists and by the m_selfDesense field. It then takes the
 * targeted property's values from the remaining cases. Those values are intersected in turn with
 * the values found among cases matching each single selected value of every other property.
 * GetTargetedValues supplies the property-to-member mapping used for the starting set and for
 * every intersection step.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows;
using System.Windows.Controls;

namespace TestPlanPlugin
{
    public partial class TestPlanPlugin : UserControl, INotifyPropertyChanged
    {
        /// <summary>
        /// A null or empty selection list leaves that property unconstrained. UnplannedCases itself
        /// must not be null, because Where throws on a null source. The parameter is only
        /// reassigned locally to new lists, so the caller's list is not changed.
        /// </summary>
        private List<String> GetFilteredPropertyValues(FilterProperty Targeted, List<TestCase> UnplannedCases, List<string> SelectedAggTech, List<string> SelectedVicTech, List<string> SelectedVicBand, List<string> SelectedAggBands, List<string> SelectedChans, List<string> SelectedBandwidths, List<string> SelectedAggBandwidths, List<string> SelectedActiveSlot, List<string> SelectedAggActiveSlot, List<string> SelectedID, List<string> SelectedAggID, List<string> SelectedPollType)
        {
            

            #region select victim and aggressor node

            // Pre-filter: for each list given, keep only cases whose value is among the
            // selections. VicBand, AggBands and Chans are not applied here and act only in the
            // intersection stage. The pre-filter also covers the Targeted property's own list. For
            // example, with Targeted AggTech and SelectedAggTech {X}, only X can be offered.
            if (SelectedAggTech != null && SelectedAggTech.Count > 0)
                UnplannedCases = UnplannedCases.Where(x => SelectedAggTech.Contains(x.AggTech)).ToList();

            if (SelectedVicTech != null && SelectedVicTech.Count > 0)
                UnplannedCases = UnplannedCases.Where(x => SelectedVicTech.Contains(x.VicTech)).ToList();

            if (SelectedBandwidths != null && SelectedBandwidths.Count > 0)
                UnplannedCases = UnplannedCases.Where(x => SelectedBandwidths.Contains(x.Bandwidth)).ToList();

            if (SelectedAggBandwidths != null && SelectedAggBandwidths.Count > 0)
                UnplannedCases = UnplannedCases.Where(x => SelectedAggBandwidths.Contains(x.AggBandwidth)).ToList();

            if (SelectedActiveSlot != null && SelectedActiveSlot.Count > 0)
                UnplannedCases = UnplannedCases.Where(x => SelectedActiveSlot.Contains(x.ActiveSlot)).ToList();

            if (SelectedAggActiveSlot != null && SelectedAggActiveSlot.Count > 0)
                UnplannedCases = UnplannedCases.Where(x => SelectedAggActiveSlot.Contains(x.AggActiveSlot)).ToList();

            if (SelectedID != null && SelectedID.Count > 0)
                UnplannedCases = UnplannedCases.Where(x => SelectedID.Contains(x.ID)).ToList();

            if (SelectedAggID != null && SelectedAggID.Count > 0)
                UnplannedCases = UnplannedCases.Where(x => SelectedAggID.Contains(x.AggID)).ToList();

            if (SelectedPollType != null && SelectedPollType.Count > 0)
                UnplannedCases = UnplannedCases.Where(x => SelectedPollType.Contains(x.PollType)).ToList();

            // Cases whose SelfDesense differs from m_selfDesense are dropped whatever the target,
            // so this step alone can make the result empty.
            UnplannedCases = UnplannedCases.Where(x => x.SelfDesense == m_selfDesense).ToList();//Select the testcase, selfdesesne is TRUE or FALSE


            #endregion

            // The starting set holds every targeted value of the remaining cases, duplicates
            // included. If no intersection below runs, those duplicates reach the caller.
            // Intersect returns distinct values in first-seen order, so after any step each value
            // appears once.
            var offeredValues = GetTargetedValues(Targeted, UnplannedCases);

           
            #region select and intersect all filters

            // Each block skips the Targeted property itself and intersects once per selected
            // value. A value therefore survives only if it occurs alongside every selected value
            // of every other property. Example: target VicBand, SelectedVicTech {A, B}; A cases
            // have bands {1, 2} and B cases have {2, 3}, so the offered set becomes {2}. A
            // selected value with no remaining cases empties the result.
            if (SelectedVicTech != null && Targeted != FilterProperty.VicTech && SelectedVicTech.Count != 0)
            {
                foreach (var singleVicTech in SelectedVicTech)
                {
                    var valuesForSelection = GetTargetedValues(Targeted, UnplannedCases.Where(x => singleVicTech == x.VicTech).ToList());
                    offeredValues = offeredValues.Intersect(valuesForSelection).ToList();
                }
            }
            // VicBand was not pre-filtered, so the cases for each band come from the set narrowed
            // only by the other lists and SelfDesense.
            if (SelectedVicBand != null && Targeted != FilterProperty.VicBand && SelectedVicBand.Count != 0)
            {
                foreach (var singleVicBand in SelectedVicBand)
                {
                    var valuesForSelection = GetTargetedValues(Targeted, UnplannedCases.Where(x => singleVicBand == x.VicBand).ToList());
                    offeredValues = offeredValues.Intersect(valuesForSelection).ToList();
                }
            }

            if (Targeted !=FilterProperty.AggBand && SelectedAggBands != null && SelectedAggBands.Count != 0)
            {
                foreach (var singleBand in SelectedAggBands)
                {
                    var valuesForSelection = GetTargetedValues(Targeted, UnplannedCases.Where(x => singleBand == x.AggBand).ToList());
                    offeredValues = offeredValues.Intersect(valuesForSelection).ToList();
                }
            }

            // The Chan selection is matched against the AggChans member, the same member
            // GetTargetedValues reads for FilterProperty.Chan.
            if (Targeted != FilterProperty.Chan && SelectedChans != null && SelectedChans.Count != 0)
            {
                foreach (var singleChan in SelectedChans)
                {
                    var valuesForSelection = GetTargetedValues(Targeted, UnplannedCases.Where(x => singleChan == x.AggChans).ToList());
                    offeredValues = offeredValues.Intersect(valuesForSelection).ToList();
                }
            }

            if (Targeted != FilterProperty.Bandwidth && SelectedBandwidths != null && SelectedBandwidths.Count !=0)
            {
                foreach (var singleBandwidth in SelectedBandwidths)
                {
                    var valuesForSelection = GetTargetedValues(Targeted, UnplannedCases.Where(x => singleBandwidth == x.Bandwidth).ToList());
                    offeredValues = offeredValues.Intersect(valuesForSelection).ToList();
                }
            }
       

            if (Targeted != FilterProperty.AggBandwidth && SelectedAggBandwidths != null && SelectedAggBandwidths.Count != 0)
            {
                foreach (var singleBandwidth in SelectedAggBandwidths)
                {
                    var valuesForSelection = GetTargetedValues(Targeted, UnplannedCases.Where(x => singleBandwidth == x.AggBandwidth).ToList());
                    offeredValues = offeredValues.Intersect(valuesForSelection).ToList();
                }
            }

            // AggTech was already pre-filtered, so the cases matching each selected tech are a
            // subset of what remains. A selected tech with no cases left still yields an empty
            // value list, and the intersection then empties the result.
            if (Targeted != FilterProperty.AggTech && SelectedAggTech != null &&  SelectedAggTech.Count != 0)
            {
                foreach (var singleTech in SelectedAggTech)
                {
                    var valuesForSelection = GetTargetedValues(Targeted, UnplannedCases.Where(x => singleTech == x.AggTech).ToList());
                    offeredValues = offeredValues.Intersect(valuesForSelection).ToList();
                }
            }

            if (Targeted != FilterProperty.ActiveSlot && SelectedActiveSlot != null && SelectedActiveSlot.Count != 0)
            {
                foreach (var singleActiveSlot in SelectedActiveSlot)
                {
                    var valuesForSelection = GetTargetedValues(Targeted, UnplannedCases.Where(x => singleActiveSlot == x.ActiveSlot).ToList());
                    offeredValues = offeredValues.Intersect(valuesForSelection).ToList();
                }
            }

            if (Targeted != FilterProperty.AggActiveSlot && SelectedAggActiveSlot != null && SelectedAggActiveSlot.Count != 0)
            {
                foreach (var singleAggActiveSlot in SelectedAggActiveSlot)
                {
                    var valuesForSelection = GetTargetedValues(Targeted, UnplannedCases.Where(x => singleAggActiveSlot == x.AggActiveSlot).ToList());
                    offeredValues = offeredValues.Intersect(valuesForSelection).ToList();
                }
            }

            if (Targeted != FilterProperty.ID && SelectedID != null && SelectedID.Count != 0)
            {
                foreach (var singleID in SelectedID)
                {
                    var valuesForSelection = GetTargetedValues(Targeted, UnplannedCases.Where(x => singleID == x.ID).ToList());
                    offeredValues = offeredValues.Intersect(valuesForSelection).ToList();
                }
            }

            if (Targeted != FilterProperty.AggID && SelectedAggID != null && SelectedAggID.Count != 0)
            {
                foreach (var singleAggID in SelectedAggID)
                {
                    var valuesForSelection = GetTargetedValues(Targeted, UnplannedCases.Where(x => singleAggID == x.AggID).ToList());
                    offeredValues = offeredValues.Intersect(valuesForSelection).ToList();
                }
            }

            // This is the last intersection. The order of the blocks does not change which values
            // survive, only the order left from the first-seen values.
            if (Targeted != FilterProperty.PollType && SelectedPollType != null && SelectedPollType.Count != 0)
            {
                foreach (var singlePollType in SelectedPollType)
                {
                    var valuesForSelection = GetTargetedValues(Targeted, UnplannedCases.Where(x => singlePollType == x.PollType).ToList());
                    offeredValues = offeredValues.Intersect(valuesForSelection).ToList();
                }
            }

            #endregion


            // Returns a list built by the method itself. It is empty when the selections share no
            // cases.
            return offeredValues;
        }

        /// <summary>
        /// The Targeted property's value of each case, in case order; duplicates stay.
        /// </summary>
        private List<string> GetTargetedValues(FilterProperty Targeted, List<TestCase> cases)
        {
            Func<TestCase, string> value;
            // Maps the FilterProperty to the TestCase member whose value is read. The intersection
            // loops filter on the same members directly, so a change here must be matched there.
            switch (Targeted)
            {
                case FilterProperty.VicTech: value = x => x.VicTech; break;
                case FilterProperty.VicBand: value = x => x.VicBand; break;
                case FilterProperty.AggBand: value = x => x.AggBand; break;
                case FilterProperty.Chan: value = x => x.AggChans; break;
                case FilterProperty.Bandwidth: value = x => x.Bandwidth; break;
                case FilterProperty.AggBandwidth: value = x => x.AggBandwidth; break;
                case FilterProperty.AggTech: value = x => x.AggTech; break;
                case FilterProperty.ActiveSlot: value = x => x.ActiveSlot; break;
                case FilterProperty.AggActiveSlot: value = x => x.AggActiveSlot; break;
                case FilterProperty.ID: value = x => x.ID; break;
                case FilterProperty.AggID: value = x => x.AggID; break;
                case FilterProperty.PollType: value = x => x.PollType; break;
                // Any FilterProperty not listed above falls back to the SelfDesense value
                // converted with ToString.
                default: value = x => x.SelfDesense.ToString(); break;
            }
            // The cases list must not be null. A member that is null is passed through as a null
            // entry.
            return cases.Select(value).ToList();
        }
    }
}
