namespace ExternalConnector.TaxonomyWebClient
{
    using System;
    using System.CodeDom.Compiler;
    using System.Xml.Serialization;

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

    [Serializable]
    [XmlType(Namespace = "http://schemas.microsoft.com/sharepoint/taxonomy/soap/")]
    [GeneratedCode("System.Xml", "4.0.30319.18408")]
    public enum StringMatchOption
    {
        StartsWith = 0,
        ExactMatch = 1,
    }
}
