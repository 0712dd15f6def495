/*
 * Builds and resets the lists of checkable filter values behind the selection boxes, and handles
 * the test case grid's Space and Delete keys. InitializeSelectionBoxes fills each list from the
 * distinct non-empty values of one field across UnplannedCases, UnplannedAgg2Cases or
 * UnplannedAgg3Cases, or from CABands, with every item unchecked. UpdateFilter can later bring a
 * list in line with a new set of values while keeping the check state of values that stay. The
 * ClearAllSelectionBoxes methods only uncheck items and never remove them. PropertyChanged is
 * raised through OnPropertyChanged so bound views see property updates.
 */
using System;
using System.Linq;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Documents;
using System.Windows.Input;
using System.Xml.Linq;
using System.Windows.Xps;
using System.Windows.Xps.Packaging;
using System.Windows.Xps.Serialization;
using System.Collections.ObjectModel;
using System.Windows.Threading;


namespace TestPlanPlugin
{
	/// <summary>
	/// Interaction logic for TestPlanPlugin.xaml
	/// </summary>
	public partial class TestPlanPlugin : UserControl, INotifyPropertyChanged
	{
		#region Data Binding Clear Selection boxes
		/// <summary>
		/// Unchecks the victim, SCELL, bandwidth, slot, ID and channel boxes and keeps their items;
		/// ToList is what makes List.ForEach available here.
		/// </summary>
		private void ClearAllSelectionBoxes()
		{
			SelectionVicBand.ToList().ForEach((x) => x.IsChecked = false);
			SelectionSCELL2Band.ToList().ForEach((x) => x.IsChecked = false);
			SelectionSCELL3Band.ToList().ForEach(x => x.IsChecked = false);
			SelectionSCELL4Band.ToList().ForEach(x => x.IsChecked = false);
			SelectionSCELL5Band.ToList().ForEach(x => x.IsChecked = false);
			SelectionVicTech.ToList().ForEach((x) => x.IsChecked = false);
			SelectionBandwidth.ToList().ForEach((x) => x.IsChecked = false);
			SelectionActiveSlot.ToList().ForEach((x) => x.IsChecked = false);
			SelectionID.ToList().ForEach((x) => x.IsChecked = false);
			SelectionChan.ToList().ForEach((x) => x.IsChecked = false);
		}

		/// <summary>
		/// Same reset for the boxes built from UnplannedAgg2Cases.
		/// </summary>
		private void ClearAllSelectionBoxes2()
		{
			SelectionAggTech2.ToList().ForEach((x) => x.IsChecked = false);
			SelectionBandwidth2.ToList().ForEach((x) => x.IsChecked = false);
			SelectionActiveSlot2.ToList().ForEach((x) => x.IsChecked = false);
			SelectionID2.ToList().ForEach((x) => x.IsChecked = false);
			SelectionPollType2.ToList().ForEach((x) => x.IsChecked = false);
			SelectionChan2.ToList().ForEach((x) => x.IsChecked = false);
			SelectionAggBand2.ToList().ForEach((x) => x.IsChecked = false);
		}

		/// <summary>
		/// Same reset for the boxes built from UnplannedAgg3Cases.
		/// </summary>
		private void ClearAllSelectionBoxes3()
		{
			SelectionAggTech3.ToList().ForEach((x) => x.IsChecked = false);
			SelectionBandwidth3.ToList().ForEach((x) => x.IsChecked = false);
			SelectionActiveSlot3.ToList().ForEach((x) => x.IsChecked = false);
			SelectionID3.ToList().ForEach((x) => x.IsChecked = false);
			SelectionPollType3.ToList().ForEach((x) => x.IsChecked = false);
			SelectionChan3.ToList().ForEach((x) => x.IsChecked = false);
			SelectionAggBand3.ToList().ForEach((x) => x.IsChecked = false);
		}
		#endregion

		/// <summary>
		/// Will get called right before a plugin is closed, and will give the
		/// plugin the opportunity to keep the plugin open by returning false
		/// </summary>
		/// <returns></returns>
		public bool Closing()
		{
			// By Default, returns true to allow the plugin to close, 
			// but the plugin can return false to stop the default close event
			return true;
		}

		/// <summary>
		/// Merges in place: with current [A, B] and new [B, C], A is removed, B keeps its item and
		/// check state, and C is added with defaultChecked. The caller's newFilterOptions list is
		/// consumed, because matched values are removed from it.
		/// </summary>
		private void UpdateFilter(List<string> newFilterOptions, ObservableCollection<CheckedListBoxItem> currentFilterOptions, bool defaultChecked)
		{
			var removeFilters = new List<CheckedListBoxItem>();
			foreach (CheckedListBoxItem filter in currentFilterOptions)
			{
				// List.Remove drops only the first match, so a value listed twice in
				// newFilterOptions still has one copy left and gets a second item in the loop
				// below.
				if (newFilterOptions.Contains(filter.Item))
				{
					newFilterOptions.Remove(filter.Item);
				}
				else
				{
					// Removals are collected first because removing from an ObservableCollection
					// while enumerating it makes the foreach throw.
					removeFilters.Add(filter);
				}
			}

			foreach (var filterToRemove in removeFilters)
			{
				currentFilterOptions.Remove(filterToRemove);
			}

			// Only values with no existing item are left at this point, so they are appended after
			// the surviving items.
			foreach (string filter in newFilterOptions)
			{
				currentFilterOptions.Add(new CheckedListBoxItem() { Item = filter, IsChecked = defaultChecked });
			}
		}

		/// <summary>
		/// Each loop appends distinct values in first-seen order and skips empty strings, so the
		/// Add-filled collections grow with every call. The bandwidth, victim tech and victim band
		/// collections are reassigned instead.
		/// </summary>
		private void InitializeSelectionBoxes()
		{
			#region Agg Column
			foreach (var aggTech in UnplannedCases.Select(w => w.AggTech).Distinct().Where(w => w != string.Empty))
			{ SelectionAggTech.Add(new CheckedListBoxItem() { Item = aggTech, IsChecked = false }); }

			foreach (var aggBand in UnplannedCases.Select(w => w.AggBand).Distinct().Where(w => w != string.Empty))
			{ SelectionAggBand.Add(new CheckedListBoxItem() { Item = aggBand, IsChecked = false }); }

			foreach (var aggChan in UnplannedCases.Select(w => w.AggChans).Distinct().Where(w => w != string.Empty))
			{ SelectionChan.Add(new CheckedListBoxItem() { Item = aggChan, IsChecked = false }); }
			#endregion

			// This replaces the collection object rather than adding to it, so any items it held
			// before are dropped.
			SelectionBandwidth = GetVictimBandwidths();
			foreach (var aggBandwidth in UnplannedCases.Select(w => w.AggBandwidth).Distinct().Where(w => w != string.Empty))
			{ SelectionAggBandwidth.Add(new CheckedListBoxItem() { Item = aggBandwidth, IsChecked = false }); }
			#region Vic Column
			SelectionVicTech = GetVictimTechs();
			SelectionVicBand = GetVictimBands();
			#endregion
			#region SCELL2 Column
			// All four SCELL columns draw on the same CABands values but get separate item
			// objects, so checking a band in one column leaves the others unchanged.
			foreach (var SCELL2Band in CABands.Distinct().Where(w => w != string.Empty))
			{
				SelectionSCELL2Band.Add(new CheckedListBoxItem() { Item = SCELL2Band, IsChecked = false });
			}
			#endregion

			#region SCELL3 Column
			foreach (var SCELL3Band in CABands.Distinct().Where(w => w != string.Empty))
			{
				SelectionSCELL3Band.Add(new CheckedListBoxItem() { Item = SCELL3Band, IsChecked = false });
			}
			#endregion

			#region SCELL4 Column
			foreach (var SCELL4Band in CABands.Distinct().Where(w => w != string.Empty))
			{
				SelectionSCELL4Band.Add(new CheckedListBoxItem() { Item = SCELL4Band, IsChecked = false });
			}
			#endregion

			#region SCELL5 Column
			foreach (var SCELL5Band in CABands.Distinct().Where(w => w != string.Empty))
			{
				SelectionSCELL5Band.Add(new CheckedListBoxItem() { Item = SCELL5Band, IsChecked = false });
			}
			#endregion

			foreach (var activeSlot in UnplannedCases.Select(w => w.ActiveSlot).Distinct().Where(w => w != string.Empty))
			{ SelectionActiveSlot.Add(new CheckedListBoxItem() { Item = activeSlot, IsChecked = false }); }

			foreach (var aggActiveSlot in UnplannedCases.Select(w => w.AggActiveSlot).Distinct().Where(w => w != string.Empty))
			{ SelectionAggActiveSlot.Add(new CheckedListBoxItem() { Item = aggActiveSlot, IsChecked = false }); }

			foreach (var id in UnplannedCases.Select(w => w.ID).Distinct().Where(w => w != string.Empty))
			{ SelectionID.Add(new CheckedListBoxItem() { Item = id, IsChecked = false }); }

			foreach (var aggID in UnplannedCases.Select(w => w.AggID).Distinct().Where(w => w != string.Empty))
			{ SelectionAggID.Add(new CheckedListBoxItem() { Item = aggID, IsChecked = false }); }

			foreach (var pollType in UnplannedCases.Select(w => w.PollType).Distinct().Where(w => w != string.Empty))
			{ SelectionPollType.Add(new CheckedListBoxItem() { Item = pollType, IsChecked = false }); }

			#region 2-Agg Column
			// The two-agg bandwidth list below uses each case's Bandwidth field, because these
			// cases have no separate aggregate bandwidth column in this code.
			foreach (var aggTech in UnplannedAgg2Cases.Select(w => w.AggTech).Distinct().Where(w => w != string.Empty))
			{ SelectionAggTech2.Add(new CheckedListBoxItem() { Item = aggTech, IsChecked = false }); }

			foreach (var aggBand in UnplannedAgg2Cases.Select(w => w.AggBand).Distinct().Where(w => w != string.Empty))
			{ SelectionAggBand2.Add(new CheckedListBoxItem() { Item = aggBand, IsChecked = false }); }

			foreach (var aggChan in UnplannedAgg2Cases.Select(w => w.AggChans).Distinct().Where(w => w != string.Empty))
			{ SelectionChan2.Add(new CheckedListBoxItem() { Item = aggChan, IsChecked = false }); }

			foreach (var bw in UnplannedAgg2Cases.Select(w => w.Bandwidth).Distinct().Where(w => w != string.Empty))
			{ SelectionBandwidth2.Add(new CheckedListBoxItem() { Item = bw, IsChecked = false }); }

			foreach (var activeSlot in UnplannedAgg2Cases.Select(w => w.ActiveSlot).Distinct().Where(w => w != string.Empty))
			{ SelectionActiveSlot2.Add(new CheckedListBoxItem() { Item = activeSlot, IsChecked = false }); }

			foreach (var id in UnplannedAgg2Cases.Select(w => w.ID).Distinct().Where(w => w != string.Empty))
			{ SelectionID2.Add(new CheckedListBoxItem() { Item = id, IsChecked = false }); }

			foreach (var pollType in UnplannedAgg2Cases.Select(w => w.PollType).Distinct().Where(w => w != string.Empty))
			{ SelectionPollType2.Add(new CheckedListBoxItem() { Item = pollType, IsChecked = false }); }
            #endregion

            #region 3-Agg Column
			foreach (var aggTech in UnplannedAgg3Cases.Select(w => w.AggTech).Distinct().Where(w => w != string.Empty))
			{ SelectionAggTech3.Add(new CheckedListBoxItem() { Item = aggTech, IsChecked = false }); }

			foreach (var aggBand in UnplannedAgg3Cases.Select(w => w.AggBand).Distinct().Where(w => w != string.Empty))
			{ SelectionAggBand3.Add(new CheckedListBoxItem() { Item = aggBand, IsChecked = false }); }

			foreach (var aggChan in UnplannedAgg3Cases.Select(w => w.AggChans).Distinct().Where(w => w != string.Empty))
			{ SelectionChan3.Add(new CheckedListBoxItem() { Item = aggChan, IsChecked = false }); }

			foreach (var bw in UnplannedAgg3Cases.Select(w => w.Bandwidth).Distinct().Where(w => w != string.Empty))
			{ SelectionBandwidth3.Add(new CheckedListBoxItem() { Item = bw, IsChecked = false }); }

			foreach (var activeSlot in UnplannedAgg3Cases.Select(w => w.ActiveSlot).Distinct().Where(w => w != string.Empty))
			{ SelectionActiveSlot3.Add(new CheckedListBoxItem() { Item = activeSlot, IsChecked = false }); }

			foreach (var id in UnplannedAgg3Cases.Select(w => w.ID).Distinct().Where(w => w != string.Empty))
			{ SelectionID3.Add(new CheckedListBoxItem() { Item = id, IsChecked = false }); }

			foreach (var pollType in UnplannedAgg3Cases.Select(w => w.PollType).Distinct().Where(w => w != string.Empty))
			{ SelectionPollType3.Add(new CheckedListBoxItem() { Item = pollType, IsChecked = false }); }
			#endregion
		}

		/// <summary>
		/// Returns a new collection on each call, so checked states in any earlier instance are not
		/// carried over.
		/// </summary>
		private ObservableCollection<CheckedListBoxItem> GetVictimBandwidths()
		{
			var returnCollection = new ObservableCollection<CheckedListBoxItem>();
			foreach (string bandwidth in UnplannedCases.Select(w => w.Bandwidth).Distinct().Where(w => w != string.Empty))
			{
				returnCollection.Add(new CheckedListBoxItem() { Item = bandwidth, IsChecked = false });
			}

			return returnCollection;
		}

		private ObservableCollection<CheckedListBoxItem> GetVictimBands()
		{
			var returnCollection = new ObservableCollection<CheckedListBoxItem>();
			foreach (string vicband in UnplannedCases.Select(w => w.VicBand).Distinct().Where(w => w != string.Empty))
			{
				returnCollection.Add(new CheckedListBoxItem() { Item = vicband, IsChecked = false });
			}

			return returnCollection;
		}

		private ObservableCollection<CheckedListBoxItem> GetVictimTechs()
		{
			var returnCollection = new ObservableCollection<CheckedListBoxItem>();
			foreach (string vicTech in UnplannedCases.Select(w => w.VicTech).Distinct().Where(w => w != string.Empty))
			{
				returnCollection.Add(new CheckedListBoxItem() { Item = vicTech, IsChecked = false });
			}

			return returnCollection;
		}
		/// <summary>
		/// Builds a ComboBox from resources. If the style key is missing or has another type, the
		/// as-cast gives null. The DataTemplate cast throws only when the resource exists with a
		/// different type.
		/// </summary>
		private ComboBox GetItemsControl()
		{
			return new ComboBox()
			{
				Style = this.Resources["SelectionBoxStyle"] as Style,
				ItemTemplate = (DataTemplate)this.Resources["CheckBoxDataTemplate"],
				HorizontalContentAlignment = System.Windows.HorizontalAlignment.Left,
			};
		}

		/// <summary>
		/// Unchecks each item in place and leaves the collection's membership alone.
		/// </summary>
		private void UnselectAllInCollection(ObservableCollection<CheckedListBoxItem> col)
		{
			foreach (CheckedListBoxItem item in col)
			{
				item.IsChecked = false;
			}
		}

		public event PropertyChangedEventHandler PropertyChanged;
		/// <summary>
		/// When nothing is subscribed, PropertyChanged is null and the call does nothing.
		/// </summary>
		public void OnPropertyChanged(string propertyName)
		{
			if (this.PropertyChanged != null)
				this.PropertyChanged(this, new PropertyChangedEventArgs(propertyName));
		}

		/// <summary>
		/// Runs on the preview event, so it acts before the grid's own key handling.
		/// </summary>
		private void dataGridTestCases_PreviewKeyDown(object sender, KeyEventArgs e)
		{
			if (e.Key == Key.Space)
			{
				// Toggle rule: if any selected case is unchecked, all selected become checked,
				// otherwise all become unchecked. With three selected and two checked, all three
				// become checked; with all three checked, all three become unchecked. With an
				// empty selection, nothing changes.
				var newCheckedState = false;
				foreach (TestCase singleCase in dataGridTestCases.SelectedItems)
				{
					if (false == singleCase.IsChecked)
					{
						newCheckedState = true;
						break;
					}
				}

				foreach (TestCase singleCase in dataGridTestCases.SelectedItems)
				{
					singleCase.IsChecked = newCheckedState;
				}

				// Marking the event handled keeps the grid from also treating Space as its own
				// input.
				e.Handled = true;
			}
			else if (e.Key == Key.Delete && dataGridTestCases.SelectedItems.Count > 0)
			{
				MessageBoxResult result = MessageBox.Show("Are you sure you want to delete the selected cases?", "Warning", MessageBoxButton.YesNo);

				if (result == MessageBoxResult.Yes)
				{
					// SelectedItems is copied into a list first so the loop does not walk a
					// collection that can change as cases are removed.
					var caseList = new List<TestCase>(dataGridTestCases.SelectedItems.Cast<TestCase>());
					foreach (var singleCase in caseList)
					{
						CurrentCases.Remove(singleCase);
					}
					// The count is the number of selected cases, whether or not each one was found
					// in CurrentCases.
					PluginStatus = "Deleted " + PluralString(caseList.Count, "Test Case") + ".";
				}
			}
		}
		#region Helper Functions
		/// <summary>
		/// For " a, ,b ," Split keeps " a", " " and "b " and drops only the zero-length last piece,
		/// so the result is ["a", "", "b"]. A whitespace-only entry therefore survives as an empty
		/// string, and a null input throws.
		/// </summary>
		public static List<string> SplitTrimCommaValues(string input)
		{
			return input.Split(new string[] { "," }, StringSplitOptions.RemoveEmptyEntries).Select(x => x.Trim()).ToList();
		}
		#endregion
		#region EventHandlers
		private void projectProperty_LostFocus(object sender, RoutedEventArgs e)
		{
		}
		#endregion
	}
}
