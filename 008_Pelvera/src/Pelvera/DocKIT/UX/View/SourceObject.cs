/*
 * Bundles source items as public fields; every list and object starts empty rather than null,
 * while UserLoginName starts null.
 */
using Pelvera.DocKIT.UX.Model;

using System;

using System.Collections.Generic;



using System.Collections.Specialized;

namespace Pelvera.DocKIT.UX.View
{  
   public class SourceObject
    {

 
        public FSListModel SourceSingleItem = new FSListModel();
        public object SourceItemFormat = new object();

        public List<FSListModel>Items= new List<FSListModel>(); 


        public List<StringCollection> SystemExplorerItems = new List<StringCollection>();  

        /// <summary>
        /// Defaults to Dockit365Explorer unless a caller sets another kind.
        /// </summary>
        public SourceObjectType Type = SourceObjectType.Dockit365Explorer;

       
        public string UserLoginName;
        public bool IsAdded;

    }
}
