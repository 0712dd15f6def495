using System;
using System.Xml.XPath;

namespace TestPlanPlugin
{
    using System.IO.Packaging;
    using System.Net.Mail;
    using System.Windows;
    using System.Windows.Threading;

    
    /// <summary>
    /// Status of the plugin
    /// </summary>
    public enum StatusType
    {
        /// <summary>
        /// Draft state
        /// </summary>
        Draft, 

        /// <summary>
        /// Created state
        /// </summary>
        Created,

        /// <summary>
        /// Execution created
        /// </summary>
        ExecutionCreated,

        /// <summary>
        /// Under execution state
        /// </summary>
        UnderExecution,

        /// <summary>
        /// Completed state
        /// </summary>
        Completed,

        /// <summary>
        /// Protected state
        /// </summary>
        Protected
    }

    /// <summary>
    /// Target Device Type enumerator
    /// </summary>
    public enum TargetDeviceTypeEnum
    {
        /// <summary>
        /// MSM_MDM
        /// </summary>
        MSM_MDM, 

        /// <summary>
        /// APQ
        /// </summary>
        APQ, 

        /// <summary>
        /// Fusion
        /// </summary>
        Fusion
    }
}
