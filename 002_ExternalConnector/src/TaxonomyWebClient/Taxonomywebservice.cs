/*
 * The SOAP client proxy of SharePoint 2010's managed metadata web service
 * (/_vti_bin/TaxonomyClientService.asmx), with the calls the runners and wizards make: the term
 * sets of a field (GetTermSets) and the terms carrying a label (GetTermsByLabel). Callers set Url
 * and Credentials; the answers are the service's XML strings. The *CompletedEventArgs carry the
 * results for the handlers declared in CompletedEventHandlers.cs.
 */
namespace ExternalConnector.TaxonomyWebClient
{
    using System;
    using System.CodeDom.Compiler;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Web.Services;
    using System.Web.Services.Protocols;

    [GeneratedCode("System.Web.Services", "4.0.30319.18408")]
    [DebuggerStepThrough]
    [DesignerCategory("code")]
    [WebServiceBinding(Name = "Taxonomy web serviceSoap", Namespace = "http://schemas.microsoft.com/sharepoint/taxonomy/soap/")]
    public partial class Taxonomywebservice : SoapHttpClientProtocol
    {
        public Taxonomywebservice()
        {
            this.Url = "http://localhost/_vti_bin/taxonomyclientservice.asmx";
        }

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/taxonomy/soap/GetTermSets", RequestNamespace = "http://schemas.microsoft.com/sharepoint/taxonomy/soap/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/taxonomy/soap/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string GetTermSets(string sharedServiceIds, string termSetIds, int lcid, string clientTimeStamps, string clientVersions, out string serverTermSetTimeStampXml)
        {
            object[] results = this.Invoke("GetTermSets", new object[] { sharedServiceIds, termSetIds, lcid, clientTimeStamps, clientVersions });
            serverTermSetTimeStampXml = (string)results[1];
            return (string)results[0];
        }

        [SoapDocumentMethod("http://schemas.microsoft.com/sharepoint/taxonomy/soap/GetTermsByLabel", RequestNamespace = "http://schemas.microsoft.com/sharepoint/taxonomy/soap/", ResponseNamespace = "http://schemas.microsoft.com/sharepoint/taxonomy/soap/", Use = System.Web.Services.Description.SoapBindingUse.Literal, ParameterStyle = SoapParameterStyle.Wrapped)]
        public string GetTermsByLabel(string label, int lcid, StringMatchOption matchOption, int resultCollectionSize, string termIds, bool addIfNotFound)
        {
            object[] results = this.Invoke("GetTermsByLabel", new object[] { label, lcid, matchOption, resultCollectionSize, termIds, addIfNotFound });
            return (string)results[0];
        }
    }

    [GeneratedCode("System.Web.Services", "4.0.30319.18408")]
    public class TaxonomyCompletedEventArgs : AsyncCompletedEventArgs
    {
        private readonly object[] results;

        internal TaxonomyCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(exception, cancelled, userState)
        {
            this.results = results;
        }

        public string Result
        {
            get
            {
                this.RaiseExceptionIfNecessary();
                return (string)this.results[0];
            }
        }
    }

    public class AddTermsCompletedEventArgs : TaxonomyCompletedEventArgs
    {
        internal AddTermsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(results, exception, cancelled, userState) { }
    }

    public class GetChildTermsInTermCompletedEventArgs : TaxonomyCompletedEventArgs
    {
        internal GetChildTermsInTermCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(results, exception, cancelled, userState) { }
    }

    public class GetChildTermsInTermSetCompletedEventArgs : TaxonomyCompletedEventArgs
    {
        internal GetChildTermsInTermSetCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(results, exception, cancelled, userState) { }
    }

    public class GetKeywordTermsByGuidsCompletedEventArgs : TaxonomyCompletedEventArgs
    {
        internal GetKeywordTermsByGuidsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(results, exception, cancelled, userState) { }
    }

    public class GetTermSetsCompletedEventArgs : TaxonomyCompletedEventArgs
    {
        internal GetTermSetsCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(results, exception, cancelled, userState) { }
    }

    public class GetTermsByLabelCompletedEventArgs : TaxonomyCompletedEventArgs
    {
        internal GetTermsByLabelCompletedEventArgs(object[] results, Exception exception, bool cancelled, object userState) : base(results, exception, cancelled, userState) { }
    }
}
