/*
 * Code-behind for a WPF plugin control that lays out a per-carrier editor grid and switches which
 * selection controls are visible according to the chosen test case type. AddCarriers and
 * RemoveCarriers keep the columns of grdMultiTechProperties in step with the MultiTechProperties
 * list, so each carrier owns one grid column with eight rows of bound controls.
 * TestCaseType_SelectionChanged resets the multi-tech state, loads the matching unplanned case
 * list from TreeOptions, sets the m_selfDesense and m_refScanOnly flags and shows or hides
 * controls; for MultiTechCA it rebuilds the grid with a single carrier. The remaining handlers map
 * the ULCA choice to ULCACarriers, collapse the Victim Tx rows, show the HWID field and open modal
 * windows.
 */
using System;
using System.Linq;
using System.Windows;
using System.Windows.Controls;
using System.Windows.Data;
using System.Windows.Input;
using System.Windows.Threading;
using System.ComponentModel;
using EvlaRix;

namespace TestPlanPlugin
{
    public partial class TestPlanPlugin : UserControl, INotifyPropertyChanged
    {
        /// <summary>
        /// Builds one carrier column: a new view model, one Auto-width column, and eight controls
        /// in rows 0 to 7 of that column. Each control is bound to this carrier's view model
        /// through an explicit Source, so it does not depend on the grid's DataContext.
        /// </summary>
        private void AddCarriers()
        {
            // The view model is created first so every binding below can point at it. It joins
            // MultiTechProperties only at the end, after its column is complete.
            var viewModelItem = new MultiTechCAViewModel(GetVictimTechs(), GetVictimBands(), GetVictimBandwidths());

            // The column must exist before any Grid.SetColumn call, because each call reads
            // ColumnDefinitions.Count - 1 as the new column's index. For example, with one
            // existing column, Count becomes 2 and every control lands in column 1.
            grdMultiTechProperties.ColumnDefinitions.Add(new ColumnDefinition { Width = GridLength.Auto });
            ItemsControl victimTechComboBox = GetItemsControl();
            victimTechComboBox.ItemsSource = viewModelItem.VictimTech;
            Grid.SetColumn(victimTechComboBox, grdMultiTechProperties.ColumnDefinitions.Count - 1);
            Grid.SetRow(victimTechComboBox, 0);
            grdMultiTechProperties.Children.Add(victimTechComboBox);

            ItemsControl victimBandComboBox = GetItemsControl();
            victimBandComboBox.ItemsSource = viewModelItem.VictimBand;
            Grid.SetColumn(victimBandComboBox, grdMultiTechProperties.ColumnDefinitions.Count - 1);
            Grid.SetRow(victimBandComboBox, 1);
            grdMultiTechProperties.Children.Add(victimBandComboBox);

            ItemsControl victimBandwidthComboBox = GetItemsControl();
            victimBandwidthComboBox.ItemsSource = viewModelItem.VictimBandwidth;
            Grid.SetColumn(victimBandwidthComboBox, grdMultiTechProperties.ColumnDefinitions.Count - 1);
            Grid.SetRow(victimBandwidthComboBox, 2);
            grdMultiTechProperties.Children.Add(victimBandwidthComboBox);

            var beamId = new TextBox();
            // A TextBox Text binding pushes edits back to the source when the box loses focus,
            // which is the WPF default for this property.
            beamId.SetBinding(TextBox.TextProperty, new Binding("BeamId") { Source = viewModelItem });
            beamId.Height = 25;
            Grid.SetColumn(beamId, grdMultiTechProperties.ColumnDefinitions.Count - 1);
            Grid.SetRow(beamId, 3);
            grdMultiTechProperties.Children.Add(beamId);


            // The local name matches the bound view model property IsMIMO; the check box is
            // centred in its cell in row 4.
            var IsMIMO = new CheckBox();
            IsMIMO.VerticalAlignment = VerticalAlignment.Center;
            IsMIMO.HorizontalAlignment = HorizontalAlignment.Center;
            IsMIMO.SetBinding(CheckBox.IsCheckedProperty, new Binding("IsMIMO") { Source = viewModelItem });
            Grid.SetColumn(IsMIMO, grdMultiTechProperties.ColumnDefinitions.Count - 1);
            Grid.SetRow(IsMIMO, 4);
            grdMultiTechProperties.Children.Add(IsMIMO);


            // Create the "IsTxON" CheckBox
            var IsTxON = new CheckBox();
            IsTxON.VerticalAlignment = VerticalAlignment.Center;
            IsTxON.HorizontalAlignment = HorizontalAlignment.Center;
            // The binding path is "IsTxOn" on the view model; this control sits in row 5, one of
            // the rows that ToggleMultiTechCARows can collapse.
            IsTxON.SetBinding(CheckBox.IsCheckedProperty, new Binding("IsTxOn") { Source = viewModelItem });
            Grid.SetColumn(IsTxON, grdMultiTechProperties.ColumnDefinitions.Count - 1);
            Grid.SetRow(IsTxON, 5);
            grdMultiTechProperties.Children.Add(IsTxON);

            // Create the "UL RBs Start" TextBox
            var ULRBsStart = new TextBox();
            ULRBsStart.SetBinding(TextBox.TextProperty, new Binding("StartRBs") { Source = viewModelItem });
            ULRBsStart.Height = 25;
            Grid.SetColumn(ULRBsStart, grdMultiTechProperties.ColumnDefinitions.Count - 1);
            Grid.SetRow(ULRBsStart, 6);
            grdMultiTechProperties.Children.Add(ULRBsStart);

            // Create the "UL NumRBs " TextBox
            var ULNumRBs = new TextBox();
            ULNumRBs.SetBinding(TextBox.TextProperty, new Binding("NumRBs") { Source = viewModelItem });
            ULNumRBs.Height = 25;
            Grid.SetColumn(ULNumRBs, grdMultiTechProperties.ColumnDefinitions.Count - 1);
            Grid.SetRow(ULNumRBs, 7);
            grdMultiTechProperties.Children.Add(ULNumRBs);

            // Appending last keeps list order equal to column order. After the MultiTechCA reset,
            // list item 0 sits in column 1, item 1 in column 2, and so on.
            MultiTechProperties.Add(viewModelItem);
        }

        /// <summary>
        /// Undoes the latest AddCarriers. It drops the last list entry, removes every child placed
        /// in the last column, and then removes that column's definition.
        /// </summary>
        private void RemoveCarriers()
        {
            MultiTechProperties.RemoveAt(MultiTechProperties.Count() - 1);
            // The controls placed in the last column are removed together with its column definition.
            int lastColumn = grdMultiTechProperties.ColumnDefinitions.Count - 1;
            // The Children collection cannot be changed while it is being enumerated, so ToList
            // takes a snapshot of the matching children first. The column index is read before the
            // definition is removed so it still points at the carrier's column.
            foreach (var child in grdMultiTechProperties.Children.Cast<UIElement>().Where(c => Grid.GetColumn(c) == lastColumn).ToList())
                grdMultiTechProperties.Children.Remove(child);
            grdMultiTechProperties.ColumnDefinitions.RemoveAt(grdMultiTechProperties.ColumnDefinitions.Count - 1);
		 }


        /// <summary>
        /// ShowDialog opens the converter window modally and blocks this handler until the window
        /// closes.
        /// </summary>
        private void XTTConverter_Click(object sender, RoutedEventArgs e)
        {
            XTTConverterWPF.XTTtoXMLConverterWindow window = new XTTConverterWPF.XTTtoXMLConverterWindow();
            window.ShowDialog();
        }

        /// <summary>
        /// Opens the file manager window modally; control returns here only after it is closed.
        /// </summary>
        private void bnSyncFiles_Click(object sender, RoutedEventArgs e)
        {
            OnDeviceFileManagerWindow window = new OnDeviceFileManagerWindow();
            window.ShowDialog();
        }

        /// <summary>
        /// Each change first hides the multi-tech panels, clears MultiTechProperties and blanks the
        /// MIMO and beam fields of currentPlan. It then picks one branch by substring match on the
        /// selected item's text, and the first match wins. A null SelectedItem throws at the first
        /// ToString call.
        /// </summary>
        private void TestCaseType_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            //turn off anything multiTechCA-related
            spMultiTechProperties.Visibility = Visibility.Collapsed;
            spAggrMultitechProperties.Visibility = Visibility.Collapsed;
            // Only the list is cleared here; grid columns beyond column 0 stay until the
            // MultiTechCA branch removes them.
            MultiTechProperties.Clear();

            // blank out isMIMO
            if (currentPlan != null)
            {
                currentPlan.IsMIMO = false;
                currentPlan.BeamId = null;
                currentPlan.IsAggrMIMO = false;
            }

            if (TestCaseTypeSelectcomboBox.SelectedItem.ToString().Contains("Self Desense"))
            {
                gridSelectionColumnsVic.Visibility = Visibility.Visible;

                // Reset DLCA and ULCA to their first entries for Self Desense tests
                this.DLCASelectcomboBox.SelectedIndex = 0;  // "2DLCA"
                this.ULCASelectcomboBox.SelectedIndex = 0;  // "NONE"

                ClearAllSelectionBoxes();

                // Self Desense loads the self-desense-only case list. Its flags, self desense true
                // and ref-scan false, are what set it apart from the Rx Only Scans branch.
                unplannedCases = TreeOptions.getSelfDesenseOnlyCases();

                m_selfDesense = true;
                m_refScanOnly = false;

                // remove AggrTech gridSelectionColumns
                gridSelectionColumnsAgg1.Visibility = Visibility.Collapsed;
                itemsControlAggrTech.Visibility = Visibility.Collapsed;

                labelAggrTech.Visibility = Visibility.Collapsed;

                //set note for selecting in self desense
                SelectionNotes = "Victim Tx acts as \"aggressor\" for self desense tests";

                labelSelectionNotes.Visibility = Visibility.Collapsed;
                gridSelectionColumnsAgg2.Visibility = Visibility.Collapsed;

                //Hide aggressor CA Statements as they are not releveant for self desense
                AggCountcomboBox.Visibility = Visibility.Collapsed;
                AggCountLabel.Visibility = Visibility.Collapsed;

                //Hide Victim Tx button as it is not relevant for self desense
                checkBoxVictimTx.Visibility = Visibility.Collapsed;
                labelVictimTx.Visibility = Visibility.Collapsed;

                //Hide ULCA and DLCA statements as they are not releveant for self desense
                DLCALabel.Visibility = Visibility.Collapsed;
                DLCASelectcomboBox.Visibility = Visibility.Collapsed;
                ULCALabel.Visibility = Visibility.Collapsed;
                ULCASelectcomboBox.Visibility = Visibility.Collapsed;

                // set aggressor count to "Not Used" by default
                AggCountcomboBox.SelectedIndex = 0;
                // This is the first of two UpdateSelectionBoxes calls for this branch; the second
                // runs after the if chain.
                UpdateSelectionBoxes();
            }
            else if (TestCaseTypeSelectcomboBox.SelectedItem.ToString().Contains("Rx Only Scans"))
            {
                gridSelectionColumnsVic.Visibility = Visibility.Visible;

                // Reset DLCA and ULCA to their first entries for Self Desense tests
                this.DLCASelectcomboBox.SelectedIndex = 0;  // "2DLCA"
                this.ULCASelectcomboBox.SelectedIndex = 0;  // "NONE"

                ClearAllSelectionBoxes();

                // Rx Only Scans uses the same layout as Self Desense but loads the full getCases
                // list and sets both flags to true.
                unplannedCases = TreeOptions.getCases();

                m_selfDesense = true;
                m_refScanOnly = true;

                // remove AggrTech gridSelectionColumns
                gridSelectionColumnsAgg1.Visibility = Visibility.Collapsed;
                itemsControlAggrTech.Visibility = Visibility.Collapsed;

                labelAggrTech.Visibility = Visibility.Collapsed;

                //set note for selecting in self desense
                SelectionNotes = "Victim Tx acts as \"aggressor\" for self desense tests";

                labelSelectionNotes.Visibility = Visibility.Collapsed;
                gridSelectionColumnsAgg2.Visibility = Visibility.Collapsed;

                //Hide aggressor CA Statements as they are not releveant for self desense
                AggCountcomboBox.Visibility = Visibility.Collapsed;
                AggCountLabel.Visibility = Visibility.Collapsed;

                //Hide Victim Tx button as it is not relevant for self desense
                checkBoxVictimTx.Visibility = Visibility.Collapsed;
                labelVictimTx.Visibility = Visibility.Collapsed;

                //Hide ULCA and DLCA statements as they are not releveant for self desense
                DLCALabel.Visibility = Visibility.Collapsed;
                DLCASelectcomboBox.Visibility = Visibility.Collapsed;
                ULCALabel.Visibility = Visibility.Collapsed;
                ULCASelectcomboBox.Visibility = Visibility.Collapsed;

                // set aggressor count to "Not Used" by default
                AggCountcomboBox.SelectedIndex = 0;
                UpdateSelectionBoxes();
            }
            else if (TestCaseTypeSelectcomboBox.SelectedItem.ToString().Contains("LTE-CA"))
            {
                gridSelectionColumnsVic.Visibility = Visibility.Visible;
                ClearAllSelectionBoxes();

                unplannedCases = TreeOptions.getLTECAOnlyCases();
                m_selfDesense = false;
                m_refScanOnly = false;
                // turn on AggrTech gridSelectionColumns
                gridSelectionColumnsAgg1.Visibility = Visibility.Visible;
                itemsControlAggrTech.Visibility = Visibility.Visible;

                labelAggrTech.Visibility = Visibility.Visible;
                labelSelectionNotes.Visibility = Visibility.Collapsed;

                AggCountcomboBox.Visibility = Visibility.Visible;
                AggCountLabel.Visibility = Visibility.Visible;

                checkBoxVictimTx.Visibility = Visibility.Collapsed;
                labelVictimTx.Visibility = Visibility.Collapsed;

                DLCALabel.Visibility = Visibility.Visible;
                DLCASelectcomboBox.Visibility = Visibility.Visible;
                ULCALabel.Visibility = Visibility.Visible;
                ULCASelectcomboBox.Visibility = Visibility.Visible;

                UpdateSelectionBoxes();
            }

            else if (TestCaseTypeSelectcomboBox.SelectedItem.ToString().Contains("MultiTechCA"))
            {
                gridSelectionColumnsVic.Visibility = Visibility.Collapsed;
                spMultiTechProperties.Visibility = Visibility.Visible;
                spAggrMultitechProperties.Visibility = Visibility.Visible;
                ClearAllSelectionBoxes();

                unplannedCases = TreeOptions.getMultiTechCAOnlyCases();
                m_selfDesense = false;
                m_refScanOnly = false;
                // turn on AggrTech gridSelectionColumns
                gridSelectionColumnsAgg1.Visibility = Visibility.Visible;
                itemsControlAggrTech.Visibility = Visibility.Visible;

                labelAggrTech.Visibility = Visibility.Visible;
                labelSelectionNotes.Visibility = Visibility.Collapsed;

                AggCountcomboBox.Visibility = Visibility.Visible;
                AggCountLabel.Visibility = Visibility.Visible;

                checkBoxVictimTx.Visibility = Visibility.Visible;
                labelVictimTx.Visibility = Visibility.Visible;

                DLCALabel.Visibility = Visibility.Visible;
                DLCASelectcomboBox.Visibility = Visibility.Visible;

                // remove all old columns
                if (grdMultiTechProperties.ColumnDefinitions.Count > 1)
                {
                    foreach (var child in grdMultiTechProperties.Children.Cast<UIElement>().Where(c => Grid.GetColumn(c) >= 1).ToList())
                        grdMultiTechProperties.Children.Remove(child);
                    grdMultiTechProperties.ColumnDefinitions.RemoveRange(1, grdMultiTechProperties.ColumnDefinitions.Count - 1);
                }
                // add 1st carrier
                AddCarriers();
            }
            else
            {
                // Any other test case type falls here: it loads the full case list, clears both
                // flags, shows the aggressor and Victim Tx controls, and hides DLCA and ULCA.
                gridSelectionColumnsVic.Visibility = Visibility.Visible;
                // Reset DLCA and ULCA to their first entries
                this.DLCASelectcomboBox.SelectedIndex = 0;  // "2DLCA"
                this.ULCASelectcomboBox.SelectedIndex = 0;  // "NONE"

                ClearAllSelectionBoxes();

                unplannedCases = TreeOptions.getCases();
                m_selfDesense = false;
                m_refScanOnly = false;
                // turn on AggrTech gridSelectionColumns
                gridSelectionColumnsAgg1.Visibility = Visibility.Visible;
                itemsControlAggrTech.Visibility = Visibility.Visible;
                labelAggrTech.Visibility = Visibility.Visible;

                labelSelectionNotes.Visibility = Visibility.Collapsed;

                AggCountcomboBox.Visibility = Visibility.Visible;
                AggCountLabel.Visibility = Visibility.Visible;

                checkBoxVictimTx.Visibility = Visibility.Visible;
                labelVictimTx.Visibility = Visibility.Visible;

                DLCALabel.Visibility = Visibility.Collapsed;
                DLCASelectcomboBox.Visibility = Visibility.Collapsed;
                ULCALabel.Visibility = Visibility.Collapsed;
                ULCASelectcomboBox.Visibility = Visibility.Collapsed;
                UpdateSelectionBoxes();
            }
            // Runs after every branch. For MultiTechCA it is the only refresh; for the other
            // branches it is a second refresh.
            UpdateSelectionBoxes();
        }

        /// <summary>
        /// Maps the ULCA choice to a carrier count string. Any text without "2ULCA" or "3ULCA",
        /// including "NONE", gives "1". A null SelectedItem throws before reaching the default.
        /// </summary>
        private void ULCA_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Update the ULCACarriers variable based on the selected item in the comboBox
            if (ULCASelectcomboBox.SelectedItem.ToString().Contains("2ULCA"))
            {
                ULCACarriers = "2";
            }
            else if (ULCASelectcomboBox.SelectedItem.ToString().Contains("3ULCA"))
            {
                ULCACarriers = "3";
            }
            else
            {
                ULCACarriers = "1"; // "NONE" or any other text means 1.
            }

        }

        private void labelVictimTx_MouseDown(object sender, System.Windows.Input.MouseButtonEventArgs e)
        {

        }

        /// <summary>
        /// This acts only while the MultiTechCA type is selected. IsChecked.Value throws if the
        /// check box is in its indeterminate null state.
        /// </summary>
        private void checkBoxVictimTx_Checked(object sender, RoutedEventArgs e)
        {
            // Check if the "MultiTechCA" option is selected
            if (TestCaseTypeSelectcomboBox.SelectedItem.ToString().Contains("MultiTechCA"))
            {
                bool isVictimTxEnabled = checkBoxVictimTx.IsChecked.Value;
                ToggleMultiTechCARows(isVictimTxEnabled);
            }
        }

        /// <summary>
        /// Rows 5 to 7 hold the Tx-on check box and the two RB text boxes that AddCarriers places
        /// in every carrier column. Setting a row's height to 0 hides those controls in all columns
        /// at once without removing them, so their bound values are kept. The grid needs at least
        /// eight row definitions, otherwise the indexer throws ArgumentOutOfRangeException.
        /// </summary>
        private void ToggleMultiTechCARows(bool isVictimTxEnabled)
        {
            if (isVictimTxEnabled)
            {
                // When Victim Tx is enabled
                grdMultiTechProperties.RowDefinitions[5].Height = new GridLength(30); // "Is Tx ON" 
                grdMultiTechProperties.RowDefinitions[6].Height = new GridLength(40); // "Start RBs" 
                grdMultiTechProperties.RowDefinitions[7].Height = new GridLength(40); // "Num RBs" 
            }
            else
            {
                // When Victim Tx is disabled
                grdMultiTechProperties.RowDefinitions[5].Height = new GridLength(0); // "Is Tx ON" 
                grdMultiTechProperties.RowDefinitions[6].Height = new GridLength(0); // "Start RBs" 
                grdMultiTechProperties.RowDefinitions[7].Height = new GridLength(0); // "Num RBs" 
            }
        }

        /// <summary>
        /// Any selected item whose text contains "Fusion" shows the HWID label and text box. Any
        /// other item collapses them, so they take no layout space, and a null selection throws.
        /// </summary>
        private void DeviceTypeComboBox_SelectionChanged(object sender, SelectionChangedEventArgs e)
        {
            // Display HWID field for Fusion devices only
            if (DeviceTypeComboBox.SelectedItem.ToString().Contains("Fusion"))
            {
                textBoxHWId.Visibility = Visibility.Visible;
                labelHWID.Visibility = Visibility.Visible;
            }
            else
            {
                textBoxHWId.Visibility = Visibility.Collapsed;
                labelHWID.Visibility = Visibility.Collapsed;
            }


        }
    }
}
