/*
 * Pairs a project name with its numeric RID. ToString returns the name whenever the object is
 * shown as text.
 */
namespace TestPlanPlugin
{
    public class ProjectStub
    {
        public string ProjectName { get; set; }
        public int RID { get; set; }
        public ProjectStub(string name, int rid)
        {
            ProjectName = name;
            RID = rid;
        }

        public override string ToString()
        {
            return ProjectName;
        }
    }
}
