// Stand-in for the typed reports of Crystal Reports (CrystalDecisions.CrystalReports.Engine.ReportClass
// and what a typed report class names: its sections, its parameter fields, the cached-report
// interface). A typed report carries its report file inside the program under FullResourceName and
// reads it from there; the report file is the plain format of the stand-in ReportDocument, whose
// layout is the one band that is printed per record.
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.IO;
using CrystalDecisions.Shared;

namespace CrystalDecisions.CrystalReports.Engine
{
    public abstract class ReportClass : ReportDocument
    {
        private ReportDefinition reportDefinition;

        protected ReportClass()
        {
            using (Stream stream = GetType().Assembly.GetManifestResourceStream(FullResourceName))
                if (stream != null) Load(stream);
            reportDefinition = new ReportDefinition(new Section("Details"));
        }

        /// <summary>The report file's name.</summary>
        public abstract string ResourceName { get; set; }

        public abstract bool NewGenerator { get; set; }

        /// <summary>The manifest name under which the program carries the report file.</summary>
        public abstract string FullResourceName { get; set; }

        public ISite Site { get; set; }

        /// <summary>The report's bands: the layout printed per record.</summary>
        public ReportDefinition ReportDefinition => reportDefinition;

        /// <summary>The report's parameter fields: those given a value.</summary>
        public DataDefinition DataDefinition => new DataDefinition(this);
    }

    public class Section
    {
        public Section(string name) { Name = name; }
        public string Name { get; }
    }

    public class ReportDefinition
    {
        internal ReportDefinition(params Section[] sections) { Sections = new List<Section>(sections); }
        public IList<Section> Sections { get; }
    }

    public class DataDefinition
    {
        private readonly ReportDocument report;
        internal DataDefinition(ReportDocument report) { this.report = report; }

        public IList<IParameterField> ParameterFields
        {
            get
            {
                List<IParameterField> fields = new List<IParameterField>();
                foreach (KeyValuePair<string, object> p in report.parameters) fields.Add(new ParameterField(p.Key, p.Value));
                return fields;
            }
        }
    }

    internal class ParameterField : IParameterField
    {
        internal ParameterField(string name, object value) { Name = name; CurrentValue = value; }
        public string Name { get; }
        public object CurrentValue { get; }
    }
}

namespace CrystalDecisions.Shared
{
    public interface IParameterField
    {
        string Name { get; }
        object CurrentValue { get; }
    }

    /// <summary>Named by the typed reports' cached classes (toolbox picture); carries nothing.</summary>
    public class ExportOptions
    {
    }

    /// <summary>The request a cached report is asked for.</summary>
    public class RequestContext
    {
    }
}

namespace CrystalDecisions.ReportSource
{
    public interface ICachedReport
    {
        bool IsCacheable { get; set; }
        bool ShareDBLogonInfo { get; set; }
        TimeSpan CacheTimeOut { get; set; }
        CrystalDecisions.CrystalReports.Engine.ReportDocument CreateReport();
        string GetCustomizedCacheKey(CrystalDecisions.Shared.RequestContext request);
    }

    public static class CachedReportConstants
    {
        public static readonly TimeSpan DEFAULT_TIMEOUT = TimeSpan.FromHours(6);
    }
}
