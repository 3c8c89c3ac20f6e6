using System;
using System.CodeDom.Compiler;
using System.Configuration;
using System.Diagnostics;
using System.Windows.Forms;
using System.Xml.Serialization;
using Microsoft.SharePoint.Client;
using ExternalConnector.TaxonomyWebClient;
using ExternalConnector;

namespace TaskRunner
{
    public partial class frmTaskRunner : Form
    {
        private sealed class ColumnMappingMatcher
        {
            public ColumnMapping mapping;

            public bool IsMappedField(Field selectedFLd)
            {
                return selectedFLd.InternalName == mapping.listColumn;
            }
        }
    }
}

namespace TaskRunner.Properties
{
    [GeneratedCode("Microsoft.VisualStudio.Editors.SettingsDesigner.SettingsSingleFileGenerator", "12.0.0.0")]
    internal sealed partial class Settings : ApplicationSettingsBase
    {
        private static Settings defaultInstance = (Settings)SettingsBase.Synchronized(new Settings());

        public static Settings Default
        {
            get
            {
                return defaultInstance;
            }
        }

        [ApplicationScopedSetting]
        [DebuggerNonUserCode]
        [SpecialSetting(SpecialSetting.WebServiceUrl)]
        [DefaultSettingValue("http://sharepoint.example:1010/_vti_bin/TaxonomyClientService.asmx")]
        public string FenroVo_TaxWebClient_Taxonomy_x0020_web_x0020_service
        {
            get
            {
                return (string)this["FenroVo_TaxWebClient_Taxonomy_x0020_web_x0020_service"];
            }
        }
    }
}

namespace TaskRunner.TaxWebClient
{
    [GeneratedCode("System.Web.Services", "4.0.30319.18408")]
    public delegate void AddTermsCompletedEventHandler(object sender, AddTermsCompletedEventArgs e);

    [GeneratedCode("System.Web.Services", "4.0.30319.18408")]
    public delegate void GetChildTermsInTermCompletedEventHandler(object sender, GetChildTermsInTermCompletedEventArgs e);

    [GeneratedCode("System.Web.Services", "4.0.30319.18408")]
    public delegate void GetChildTermsInTermSetCompletedEventHandler(object sender, GetChildTermsInTermSetCompletedEventArgs e);

    [GeneratedCode("System.Web.Services", "4.0.30319.18408")]
    public delegate void GetKeywordTermsByGuidsCompletedEventHandler(object sender, GetKeywordTermsByGuidsCompletedEventArgs e);

    [GeneratedCode("System.Web.Services", "4.0.30319.18408")]
    public delegate void GetTermSetsCompletedEventHandler(object sender, GetTermSetsCompletedEventArgs e);

    [GeneratedCode("System.Web.Services", "4.0.30319.18408")]
    public delegate void GetTermsByLabelCompletedEventHandler(object sender, GetTermsByLabelCompletedEventArgs e);

    [GeneratedCode("System.Xml", "4.0.30319.18408")]
    [Serializable]
    [XmlType(Namespace = "http://schemas.microsoft.com/sharepoint/taxonomy/soap/")]
    public enum StringMatchOption
    {
        /// <remarks/>
        StartsWith,
        /// <remarks/>
        ExactMatch
    }
}
