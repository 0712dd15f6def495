using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Windows.Controls;

namespace TestPlanPlugin
{
    public enum TabActions
    {
        GenerateTestPlan
    }

    /// <summary>
    /// One row of the "Test plan" tab's channel tables: a victim technology with its active slot,
    /// and the aggressor technology in the same place.
    /// </summary>
    public class ChannelsBatch
    {
        public int DisplayOrder { get; set; }
        public string VictimSignalTechnology { get; set; }
        public string VictimActiveSlot { get; set; }
        public int IsActiveSlotChecked { get; set; }
        public string AggrTech { get; set; }
    }

    /// <summary>
    /// One case of the plan handed to the host's test plan tree menu.
    /// </summary>
    public class TemplateCaseProperties
    {
        public string VictimTech { get; set; }
        public string VictimActiveSlot { get; set; }
        public string AggrTech { get; set; }
        public int VictimStartRBs { get; set; }
        public int VictimNumRBs { get; set; }
    }

    /// <summary>
    /// The "Test plan" tab's steps between its button and the host's tree menu.
    /// </summary>
    public partial class TestPlanPlugin : UserControl, INotifyPropertyChanged
    {
        private TestPlanTree.TestPlanTreeMenu menuTestPlan
        {
            get { return _mainMenu; }
        }

        /// <summary>
        /// The table is valid when it holds victim rows and each names its technology.
        /// </summary>
        private bool isUserInputValid(TabActions action)
        {
            return _VicChannelBands != null && _VicChannelBands.Count > 0 && _VicChannelBands.All(x => !string.IsNullOrEmpty(x.VictimSignalTechnology));
        }

        /// <summary>
        /// Each victim row takes the technology of the aggressor row in its place; false when a
        /// victim row has none.
        /// </summary>
        private bool combineBandDetailsaggIntoViewModel()
        {
            foreach (ChannelsBatch victim in _VicChannelBands)
            {
                ChannelsBatch aggressor = _AggChannelBands == null ? null : _AggChannelBands.FirstOrDefault(x => x.DisplayOrder == victim.DisplayOrder);
                if (aggressor == null)
                    return false;
                victim.AggrTech = aggressor.AggrTech;
            }
            return true;
        }

        private List<TemplateCaseProperties> QueryTestPlanData(int victimStartRBs, int victimNumRBs, int rows, double height)
        {
            return _VicChannelBands.Select(x => new TemplateCaseProperties
            {
                VictimTech = x.VictimSignalTechnology,
                VictimActiveSlot = x.VictimActiveSlot,
                AggrTech = x.AggrTech,
                VictimStartRBs = victimStartRBs,
                VictimNumRBs = victimNumRBs
            }).ToList();
        }

        /// <summary>
        /// The host's project viewer is fetched here in the QSPR host; the stand-in host has none.
        /// </summary>
        private void GetViewerPlugin()
        {
        }

        private void disableFilter(bool disable)
        {
            DoNotApplyFilters = disable;
        }
    }
}
