// Stands in for Microsoft.ProjectServer.Client (Project Server CSOM): enterprise custom fields, published
// projects and their queue jobs, read through the stand-in ClientContext from a local folder or a local server.
using System;
using System.Linq;
using System.Linq.Expressions;
using System.Threading;
using Microsoft.SharePoint.Client;
using Newtonsoft.Json;

namespace Microsoft.ProjectServer.Client
{
    public enum CustomFieldType { COST, DATE, DURATION, FINISHDATE, FLAG, NUMBER, TEXT }
    public enum JobState { Unknown, Processing, Success, Failed }
    public enum QueueMsgType { Unknown, ProjectPublish }
    public enum ProjectType { Project, Template }

    public class EntityType : ClientObject { public string Name { get; set; } }

    public class LookupTable : ClientObject
    {
        public string Name { get; set; }
        public string Metadata { get; set; }
    }

    public class CustomField : ClientObject
    {
        public Guid Id { get; set; }
        public string InternalName { get; set; }
        public string Name { get; set; }
        public CustomFieldType FieldType { get; set; }
        public string TypeAsString => FieldType.ToString();
        public string Formulas { get; set; }
        public bool Lookup => LookupTable != null;
        public bool EnterpriseCustomFieldType { get; set; }
        public bool IsHierarchy { get; set; }
        public ProjectType ProjectType { get; set; }
        public LookupTable LookupTable { get; set; }
        public EntityType EntityType { get; set; }
        public Guid DepartmentId { get; set; }
        public int AttributesMask { get; set; }
    }

    public class CustomFieldCollection : ClientObjectCollection<CustomField>
    {
        internal CustomFieldCollection() : base("CustomFields") { }
        /// <summary>
        /// The retrievals are ignored and the same collection is returned, so every field in the
        /// JSON gets filled whatever is listed, whereas CSOM loads only the properties named.
        /// </summary>
        public CustomFieldCollection Include(params Expression<Func<CustomField, object>>[] retrievals) => this;
    }

    public class QueueJob : ClientObject
    {
        public Guid Id { get; set; }
        public QueueMsgType MessageType { get; set; }
        public JobState JobState { get; set; }
    }

    public class PublishedProject : ClientObject
    {
        private ClientObjectCollection<QueueJob> _queueJobs;
        public Guid Id { get; set; }
        public string Name { get; set; }
        public bool IsCheckedOut { get; set; }
        public User CheckedOutBy { get; set; }
        public DateTime LastSavedDate { get; set; }
        public ProjectType ProjectType { get; set; }
        [JsonIgnore]
        public ClientObjectCollection<QueueJob> QueueJobs => _queueJobs ??= new ClientObjectCollection<QueueJob>($"Projects/{Id}/QueueJobs");
    }

    public class ProjectContext : ClientContext
    {
        public ProjectContext(string webFullUrl) : base(webFullUrl) { }
        public CustomFieldCollection CustomFields { get; } = new CustomFieldCollection();
        public ClientObjectCollection<PublishedProject> Projects { get; } = new ClientObjectCollection<PublishedProject>("Projects");

        /// <summary>Re-reads the job's queue once a second until the job has ended or the timeout (seconds) is over.</summary>
        public JobState WaitForQueue(QueueJob job, int timeoutSeconds)
        {
            var end = DateTime.Now.AddSeconds(timeoutSeconds);
            for (var state = job.JobState; ; Thread.Sleep(1000))
            {
                if (state == JobState.Success || state == JobState.Failed) return state;
                if (DateTime.Now > end) return state;
                var jobs = new ClientObjectCollection<QueueJob>(job.Source);
                jobs.Fill(Read(job.Source));
                state = jobs.FirstOrDefault(j => j.Id == job.Id)?.JobState ?? JobState.Unknown;
            }
        }
    }
}
