using System;
using System.Collections.Generic;
using System.Linq;

namespace TestPlanPlugin
{
    /// <summary>
    /// Carries one plan's settings and its test cases. The RB range, voltage and per-carrier
    /// properties are stored as strings and flags, and nothing in this class parses or range-checks
    /// them.
    /// </summary>
    public class TestPlan
    {
        // STORED PROPERTIES FOR TESTPLAN
        // for existing test plans, this should be the
        // actual RID of the plan, otherwise -1
        public int RID { get; set; }

        // test plan name
        public string Name { get; set; }

        // project associated with the test plan
		public string Project { get; set; }

        //rf card associated with test plan
        public string RFCard { get; set; }

        // start RB of the test plan
        public string StartRBs { get; set; }

        // number RBs for the test plan
        public string NumRBs { get; set; }

        // start RB of the test plan
        public string StartRBs1 { get; set; }

        // number RBs for the test plan
        public string NumRBs1 { get; set; }

        // start RB of the test plan
        public string StartRBs2 { get; set; }

        // number RBs for the test plan
        public string NumRBs2 { get; set; }

        // start RB of the test plan
        public string StartRBs3 { get; set; }

        // number RBs for the test plan
        public string NumRBs3 { get; set; }

        //Voltage for the test plan
        public string Voltage { get; set; }

        /// <summary>
        /// Keep the value from combo box in the plan file to store it
        /// </summary>
        public string SWBuild { get; set; }

        public string DataType { get; set; }

        // current status of the test plan
        public StatusType Status { get; set; }

        /// <summary>
        /// Fill the value for the scripts
        /// </summary>
        public System.DateTime PlannedStart { get; set; }

        public string Comments { get; set; }
        public string Author { get; set; }
        /// <summary>
        /// allows for display of test plan be disabled to the user
        /// </summary>
        public bool Protected { get; set; }

        //test case list
        public List<TestCase> TestCases { get; set; }

        public string TestPlanName { get; set; }

        // properties added for Execution plan to store RF card type and Device Name
        public string RfCardName { get; set; }
        public string DeviceName { get; set; }
        public string RFCPath { get; set; }
        public string SpurtoolChartPath { get; set; }
        public string BeamId { get; set; }
        // added for 2CC code
        public bool dl_mimo_c1 { get; set; }
        public bool dl_mimo_c2 { get; set; }
        public bool dl_mimo_c3 { get; set; }
        public bool dl_mimo_c4 { get; set; }
        public bool dl_mimo_c5 { get; set; }
        public int BeamID_c1 { get; set; }
        public int BeamID_c2 { get; set; }
        public int BeamID_c3 { get; set; }
        public int BeamID_c4 { get; set; }
        public int BeamID_c5 { get; set; }
        public string StartRBs_c2 { get; set; }
        public string StartRBs_c3 { get; set; }
        public string StartRBs_c4 { get; set; }
        public string StartRBs_c5 { get; set; }
        public string NumRBs_c2 { get; set; }
        public string NumRBs_c3 { get; set; }
        public string NumRBs_c4 { get; set; }
        public string NumRBs_c5 { get; set; }
        public bool IsMIMO { get; set; }
        public bool IsTxOn { get; set; }

        public int AggrBeamId { get; set; }
        public bool IsAggrMIMO { get; set; }
        public bool VictimTx_c1 { get; set; }
        public bool VictimTx_c2 { get; set; }
        public bool VictimTx_c3 { get; set; }
        public bool VictimTx_c4 { get; set; }
        public bool VictimTx_c5 { get; set; }

        //creates the object, giving default values to each property
        public TestPlan()
        {
            //stored properties
            Name = "";
            Project = "";
			RFCard = "";
            DataType = "";
            SWBuild = "";
            // default start and numrbs for testplan
            StartRBs = "0";
            // Defaults cover RB 0 through 49 for each of the four ranges. The _c2.._c5 RB strings
            // get no default and stay null.
            NumRBs = "50";
            StartRBs1 = "0";
            NumRBs1 = "50";
            StartRBs2 = "0";
            NumRBs2 = "50";
            StartRBs3 = "0";
            NumRBs3 = "50";
            Voltage = "3.7";
            TestPlanName = "";
            DeviceName = "";
            RfCardName = "";
            RFCPath = "";
            SpurtoolChartPath = "";

            Status = StatusType.Draft;
            // Local time when the object is built, so each new plan starts out scheduled for
            // "now".
            PlannedStart = DateTime.Now;
            Comments = "";
            // Author defaults to the Windows login of the process running the tool.
            Author = System.Environment.UserName;
            Protected = true;
            TestCases = new List<TestCase>();
        }

        // creates a copy of the current test plan by value, without its testcases
        public TestPlan Clone()
        {
            // Properties not assigned below keep this constructor's defaults. TestCases is a new
            // empty list, TestPlanName and the path strings are empty, the _c2.._c5 RB strings are
            // null, and the per-carrier MIMO, beam and victim values are false or 0.
            TestPlan temp = new TestPlan();
            temp.Status = this.Status;
            temp.RID = this.RID;
            temp.Name = this.Name;
            temp.Project = this.Project;
			temp.RFCard = this.RFCard;
            temp.StartRBs = this.StartRBs;
            temp.NumRBs = this.NumRBs;
            temp.StartRBs1 = this.StartRBs1;
            temp.NumRBs1 = this.NumRBs1;
            temp.StartRBs2 = this.StartRBs2;
            temp.NumRBs2 = this.NumRBs2;
            temp.StartRBs3 = this.StartRBs3;
            temp.NumRBs3 = this.NumRBs3;
			temp.Voltage = this.Voltage;
            temp.SWBuild = this.SWBuild;
			temp.DataType = this.DataType;
            temp.PlannedStart = this.PlannedStart;
            temp.Comments = this.Comments;
            temp.Author = this.Author;
            temp.Protected = this.Protected;
            temp.BeamId = this.BeamId;
            temp.AggrBeamId = this.AggrBeamId;
            temp.IsTxOn = this.IsTxOn;
            temp.IsMIMO = this.IsMIMO;
            temp.IsAggrMIMO = this.IsAggrMIMO;
            return temp;
        }

        //creates the object, filling all properties
        public TestPlan(string name, string project, string rfcard, string datatype, string swbuild, StatusType status,
            DateTime plannedstart, string comments, string author, List<TestCase> testcases, bool protect)
        {
            //stored properties
            Name = name;
            // RID, Voltage, the RB ranges and the other unlisted properties keep their type
            // defaults (0, null, false) here, not the values the parameterless constructor sets.
            Project = project;
			RFCard = rfcard;
            SWBuild = swbuild;
            DataType = datatype;
            Status = status;
            PlannedStart = plannedstart;
            Comments = comments;
            Author = author;
            Protected = protect;
            // Stores the caller's list itself, so later changes to either side show in both.
            TestCases = testcases;
        }

        //returns the status as an output, ie Draft, Created, Complete...
        public enum StatusType
        {
            /// <summary>
            /// Members are numbered 0..5 in declaration order, so reordering them changes their
            /// integer values.
            /// </summary>
            Draft,              //editable, cannot execute
            Created,            //unchangable, can execute
            ExecutionCreated,   //auto changed when the TestPlan is Executed
            UnderExecution,     //auto changed when the Execution is started in the MetaAutomation userinterface
            Completed,          //Auto changed when the Execution is completed in the MetaAutomation userinterface
            Protected,          //executed at least once
        }

        public string StatusString()
        {
            return StatusString(Status);
        }

        /// <summary>
        /// The text here must match what StatusInt accepts, including the spaces in the two-word
        /// names. Values outside the enum return null.
        /// </summary>
        public static string StatusString(StatusType status)
        {
            switch (status)
            {
                case (StatusType.Draft):
                    {
                        return "Draft";
                    }
                case (StatusType.Created):
                    {
                        return "Created";
                    }
                case (StatusType.ExecutionCreated):
                    {
                        return "Execution Created";
                    }
                case (StatusType.UnderExecution):
                    {
                        return "Under Execution";
                    }
                case (StatusType.Completed):
                    {
                        return "Completed";
                    }
                case (StatusType.Protected):
                    {
                        return "Protected";
                    }
                default:
                    {
                        return null;
                    }
            }
        }

        /// <summary>
        /// The comparison is exact and case-sensitive. Any unmatched text maps to Draft, and a null
        /// argument throws.
        /// </summary>
        public static StatusType StatusInt(string statusString)
        {
            if (statusString.Equals("Draft"))
            {
                return StatusType.Draft;
            }
            else if (statusString.Equals("Created"))
            {
                return StatusType.Created;
            }
            else if (statusString.Equals("Execution Created"))
            {
                return StatusType.ExecutionCreated;
            }
            else if (statusString.Equals("Under Execution"))
            {
                return StatusType.UnderExecution;
            }
            else if (statusString.Equals("Completed"))
            {
                return StatusType.Completed;
            }
            else if (statusString.Equals("Protected"))
            {
                return StatusType.Protected;
            }
            else
            {
                return StatusType.Draft;
            }
        }

        //Used to determine which status changes are valid based on the current status
        public List<StatusType> AvailableStatus()
        {
            // Each list includes the current status so a selector can keep it unchanged. Completed
            // allows nothing else. ExecutionCreated, UnderExecution and Protected fall to the
            // default, which offers only Draft.
            switch (Status)
            {
                case StatusType.Draft:
                    {
                        return new List<StatusType>() { StatusType.Draft, StatusType.Created };
                    }
                case StatusType.Created:
                    {
                        return new List<StatusType>() { StatusType.Created, StatusType.Completed };
                    }
                case StatusType.Completed:
                    {
                        return new List<StatusType>() { StatusType.Completed };
                    }
                default:
                    {
                        return new List<StatusType>() { StatusType.Draft };
                    }
            }
        }

        //Test Plan validator 
        public string ValidatePlan()
        {
            // An empty result means the plan is valid. Otherwise messages are joined by "\n".
            // Whitespace-only values count as missing.
            string tempErrorString = string.Empty;
            if (string.IsNullOrWhiteSpace(Project))
            {
                tempErrorString += "Field \"Project\" requires a value";
            }
            if(string.IsNullOrWhiteSpace(Name))
            {
                if(tempErrorString.Length != 0)
                {
                    tempErrorString += "\n";
                }
                tempErrorString += "Field \"Plan Name\" requires a value";
            }
            return tempErrorString;
        }

    }
}
