using System;
using System.Globalization;
using WelnoVex.Flightsim.Scenery.SceneryObject;

namespace WelnoVex.Flightsim.IssueHandling
{
    /// <summary>How grave a scenery issue is; None (last) turns a check off.</summary>
    public enum FSIssueSeverity { Information, Warning, Error, Critical, None }

    /// <summary>The level from which the validator reports issues.</summary>
    public static class SceneryValidator
    {
        public static FSIssueSeverity SeverityCheckLevel { get; set; } = FSIssueSeverity.Warning;
    }

    /// <summary>
    /// A check of the issue catalogue, one line of its file: Id|Severity|UserEditable|Description|PropertyData.
    /// It is active when its severity reaches the validator's level.
    /// </summary>
    public class FSIssueRecord
    {
        public FSIssueRecord(string line)
        {
            var f = (line ?? string.Empty).Split('|');
            Id = f[0].Trim();
            FSIssueSeverity severity;
            Severity = f.Length > 1 && Enum.TryParse(f[1].Trim(), true, out severity) ? severity : FSIssueSeverity.Warning;
            UserEditable = f.Length > 2 && string.Equals(f[2].Trim(), "true", StringComparison.OrdinalIgnoreCase);
            Description = f.Length > 3 ? f[3].Trim() : string.Empty;
            IssuePropertyData = f.Length > 4 ? f[4].Trim() : string.Empty;
            SetActiveStatus();
        }

        public string Id { get; set; }

        public string Description { get; set; }

        public FSIssueSeverity Severity { get; set; }

        public bool UserEditable { get; set; }

        /// <summary>The properties a fault of this kind lets the user edit: "type~name" joined by '#'.</summary>
        public string IssuePropertyData { get; set; }

        public bool Active { get; private set; }

        public void SetActiveStatus()
        {
            Active = Severity != FSIssueSeverity.None && Severity >= SceneryValidator.SeverityCheckLevel;
        }

        public string Serialize()
        {
            return string.Join("|", Id, Severity.ToString(), UserEditable.ToString(CultureInfo.InvariantCulture), Description, IssuePropertyData);
        }
    }
}

namespace WelnoVex.Flightsim.Types
{
    using WelnoVex.Flightsim.IssueHandling;

    /// <summary>An issue found on an object: the check's record and the object (SceneryElement).</summary>
    public class FSIssue
    {
        public FSIssue(FSIssueRecord record, SceneryBase sceneryElement)
        {
            Record = record;
            SceneryElement = sceneryElement;
        }

        public FSIssueRecord Record { get; }

        public SceneryBase SceneryElement { get; }

        public string ElementName
        {
            get { return SceneryElement.Type + " " + SceneryElement.Name; }
        }

        public string IssuePropertyData
        {
            get { return Record.IssuePropertyData; }
        }
    }
}
