using System;
using System.Xml;
using Core.SharePoint;
using SPClaimsContext = Pelvera.DocKIT.Core.SharePoint.SPOnlineClaimsContext;
using SPListCache = Pelvera.DocKIT.Core.SharePoint.SPListCache;

namespace Pelvera.Dockit.Planner.Core.SharePoint
{

    /// <summary>
    /// Holds the paging state of one traversal: how many items were read, and the position token
    /// where the next page should start.
    /// </summary>
    public class SPItemTraversalResult
    {
        #region private members
        private int   _itemCount                = 0;                // How many items we traversed
        private string _itemCollectionPostion = string.Empty;       // The where the iterator should start, "Next page" basically

        #endregion
      
        #region public methods
        
        /// <summary>
        /// Create a traversal result object
        /// </summary>
        public SPItemTraversalResult()
        {
            // On construction just clear our container
            _itemCount              = 0;
            _itemCollectionPostion  = string.Empty;
        }

        #endregion


        #region public properties

        /// <summary>
        /// Returns the count of items in the traversal
        /// </summary>
        public int ItemCount
        {
            set { _itemCount = value;}
            get { return _itemCount;;}
        }



        /// <summary>
        /// The where the iterator should start, "Next page" basically
        /// </summary>
        public string ItemCollectionPostion
        {
            get { return _itemCollectionPostion; }
            set { _itemCollectionPostion = value; }
        }

        #endregion


    }

    // SPListItemVersionInfo encapsulates a version. Version objects are managed by a Version Collection
    public class SPListItemVersionInfo
    {
        private string _versionId = string.Empty;               // Version ID, comes from the "Version" attr on the version element
        private string _url;                                                // Version URL used in construction of the full URL
        private long _size;                                                    // Size of the file for this version
        private bool _latest;
        private DateTime _created;
        private string _createdBy;
        /// <summary>
        /// Reads a version from a version element. The "Version", "Url" and "fsizedisplay"
        /// attributes must be present; any missing one throws when it is read.
        /// </summary>
        public SPListItemVersionInfo(SPListCache list, XmlElement versionNode)
        {
            // Setup me, most of the data is in the attributes
            // Versions are numbered in typical "1.0" and "1.1" format
            // Note also ows_version does not reformat the number as a float, but returns it as a string so we can pass 
            // back to server later.
            string versionId            = versionNode.Attributes["Version"].Value; 
            versionId.Replace("@",""); // Seen SP Server 2007 return @ in from of current relase version not fully tested
            this._versionId       = versionId;
            // A version ID that starts with "@" marks the current version. The stored ID keeps its
            // "@".
            this._latest                = versionId.StartsWith("@");
            this._url                       = versionNode.Attributes["Url"].Value;
            // The size is parsed as a double and cast to long, so any fractional part is dropped.
            // For example, "1536.7" becomes 1536.
            this._size                     = (long)Convert.ToDouble(versionNode.Attributes["fsizedisplay"].Value);
        }

        /// <summary>
        /// Builds a version from values already known. Created and CreatedBy are only set through
        /// this constructor.
        /// </summary>
        public SPListItemVersionInfo(string version,string url,long size,bool latest,DateTime created,string createdBy)
        {
            _versionId = version;
            _url         = url;
            _size       = size;
            _latest    = latest;
            _created   = created;
            _createdBy = createdBy;
        }
        #region Public Members

        public string VersionId
        {
            get
            {
                return _versionId;
            }
        }

        public string Url
        {
            get
            {
                return _url;
            }
        }
        
        public long Size
        {
            get
            {
                return _size;
            }
        }


        public bool Latest
        {
            get
            {
                return _latest;
            }
        }

        public string CreatedBy
        {
            get
            {
                return _createdBy;
            }
        }


        public DateTime Created
        {
            get { return _created; }
        }


        #endregion

    }

    /// <summary>
    /// Item details read from one row of list service XML. Attribute values may carry a "prefix;#"
    /// lookup tag, which IgnoreTag strips.
    /// </summary>
    public class SPListItemInfo
    {
        #region Private Data
        private string _id                              = String.Empty;                 // The ID assigned by SharePoint
        private SPListCache  _containingList = null;                   // SPFile objects are functionalized with SPList object
        private SPClaimsContext _context        = null;                        // Original context
        #endregion

        #region Public Member Data
        private string _title                       = null;                 // Note that an ID has a LeafName and a Name. The Name is site or collection relative, but Name exists only nested in a Web object. A server call would be needed to create future relative names
        private string _itemUrl                     = null;
        private long _size                      = 0;
        /// <summary>
        /// Never assigned in the shown constructor, so UIVersion stays null.
        /// </summary>
        private string _uiVersion               = null;
        private bool _isFolder                  = false;                          // Set true if file is a folder
        #endregion

        #region Constructor
 
        
        /// <summary>
        /// The "ows_ID" and "ows_FileRef" attributes are required; reading either one throws if it
        /// is missing. Title, folder flag and size are optional.
        /// </summary>
        public SPListItemInfo(SPListCache list, XmlElement itemElement)
        {
            _context            = list.Context;                     // Save the context
            _containingList = list;

            _id = itemElement.Attributes["ows_ID"].Value;
            _id = IgnoreTag(_id);
            _size = 0;
           
            // We definitely will have an path URL
            _itemUrl = itemElement.Attributes["ows_FileRef"].Value;
            // A leading "/" is forced so the title fallback below always finds a slash.
            if (!_itemUrl.StartsWith("/"))
            {
                _itemUrl = "/" + _itemUrl;
            }
            _itemUrl = IgnoreTag(_itemUrl);
            // The 2007 server does not return Title for Document & doclib or Lists, it's is returned for pictures.
            if (itemElement.HasAttribute("ows_Title"))
            {
                _title = itemElement.Attributes["ows_Title"].Value;
                _title = IgnoreTag(_title);
            }
            else
            {
                // With no Title, the last path segment is used. For example, "/lib/a/b.docx" gives
                // "b.docx".
                _title = _itemUrl.Substring(_itemUrl.LastIndexOf('/') + 1).Trim(new char[] { '/' });
            }

            // Folder and size are optional
            if (itemElement.HasAttribute("ows_FSObjType"))
            {
                // The value is matched on its last character, so a tagged value such as "7;#1"
                // counts as a folder.
                _isFolder = itemElement.Attributes["ows_FSObjType"].Value.EndsWith("1");
            }
            else
            {
                _isFolder = false;
            }

            if (itemElement.HasAttribute("ows_FileSizeDisplay"))
            {
                string _sizeInString = itemElement.Attributes["ows_FileSizeDisplay"].Value;
                _sizeInString = IgnoreTag(_sizeInString);
                if (!String.IsNullOrEmpty(_sizeInString))
                {
                    // Convert.ToInt32 throws on non-numeric text or on values beyond int range,
                    // and the exception leaves the constructor.
                    _size = Convert.ToInt32(_sizeInString);
                }
                else
                {
                    _size = 0;
                }
            }
        }
       
        #endregion

        #region Private Method
        /// <summary>
        /// Keeps the text after the first '#'. For example, "12;#Report" gives "Report". A value
        /// without '#' comes back unchanged, because IndexOf returns -1.
        /// </summary>
        public string IgnoreTag(string value)
        {
            return value.Substring(value.IndexOf('#') + 1);
        }
        #endregion

        #region Public Member Data
        /// <summary>
        /// The containing list object for this item
        /// </summary>
        public SPListCache ContainingList
        {
            get
            {
                return _containingList;
            }
        }

        public string ID
        {
            get { return _id; }
        }


        public string Title
        {
            get
            {
                return _title;
            }
        }

        /// <summary>
        /// Url for this item relative to the site, which SP seems to return consistently as a web relative URL. This will always be relative to the site not web
        /// </summary>
        public string Url
        {
            get
            {
                return _itemUrl;
            }
        }

        public long Size
        {
            get
            {
                return _size;
            }
        }


        /// <summary>
        /// The internal name for tracking the version
        /// </summary>
        public string UIVersion
        {
            get
            {
                return _uiVersion;
            }
        }


        /// <summary>
        /// Specify if this is a foklder or not
        /// </summary>
        public bool IsFolder
        {
            get
            {
                return _isFolder;
            }
        }

        #endregion

    }
}
