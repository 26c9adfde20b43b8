namespace Pelvera.DocKIT.Core.TaxonomyManagement {
    using System.Web.Services;
    using Pelvera.DocKIT.Utilities.TaxonomyManagement;
    using System.Web.Services.Protocols;
    
    
    /// <remarks/>
    [System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.7.2053.0")]
    public delegate void AddTermsCompletedEventHandler(object sender, AddTermsCompletedEventArgs e);
}
