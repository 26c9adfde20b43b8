/*
 * Keeps named character-replacement profiles in an in-memory DataSet that holds a Profiles table
 * and a child Mappings table. The stored profiles are loaded from an XML file in
 * TaskManager.ConfigFolderPath when the object is constructed, and Save writes them back. The
 * boolean template flag chooses between two file names; Save takes the flag again, so passing a
 * different value writes to the other file. Each profile is keyed by name, and each mapping is
 * keyed by profile name plus the characters to find. Deletes only mark rows until AcceptChanges
 * runs, which happens in Save and in the three-argument Add.
 */
using System;
using Logger = Pelvera.Windows.Application.Logging.ErrorLog;
using System.IO;
using System.Xml;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Data;

namespace Pelvera.DMS
{
    public class CharacterMapping
    {
        /// <summary>
        /// Owns both tables and the Profiles_Mappings relation; ReadXml and WriteXml work on it as
        /// a whole.
        /// </summary>
        private DataSet m_CharacterMappingProfilesDataset;
        private DataTable m_ProfilesTable;
        private DataTable m_MappingTable;

        /// <summary>
        /// Builds the schema and reads the stored file at once, so a missing file leaves both
        /// tables empty.
        /// </summary>
        public CharacterMapping(bool isO365Template)
        {
            LoadProfiles(isO365Template);
        }

        /// <summary>
        /// Runs when the object is garbage-collected and releases the profiles table and the
        /// dataset that owns both tables.
        /// </summary>
        ~CharacterMapping()
        {
            m_ProfilesTable.Dispose();
            m_ProfilesTable = null;
            m_CharacterMappingProfilesDataset.Dispose();
            m_CharacterMappingProfilesDataset = null;
        }

        /// <summary>
        /// Rows marked Deleted are skipped because reading their current values would throw; an
        /// empty table gives an empty collection.
        /// </summary>
        public ReadOnlyCollection<String> Profiles()
        {
            List<String> mappings = new List<String>();
            foreach (DataRow mapping in m_ProfilesTable.Rows)
            {
                if (mapping.RowState == DataRowState.Deleted)
                {
                    continue;
                }
                mappings.Add(mapping["Name"].ToString());
            }
            return mappings.AsReadOnly();
        }

        /// <summary>
        /// Finds the profile by primary key and returns its mapping rows through the relation; an
        /// unknown name yields null, not an empty array.
        /// </summary>
        public DataRow[] Mappings(string profile)
        {
            DataRow r = m_ProfilesTable.Rows.Find(profile);
            if (r == null)
            {
                return null;
            }
            return r.GetChildRows("Profiles_Mappings");
        }
        
        /// <summary>
        /// Name is the primary key, so a duplicate name makes Rows.Add throw ConstraintException,
        /// and a null name makes it throw NoNullAllowedException.
        /// </summary>
        public void Add(string ProfileName)
        {
            m_ProfilesTable.Rows.Add(new object[] { ProfileName }); 
        }

        /// <summary>
        /// When a mapping with the same profile and find characters already exists, the call does
        /// nothing and keeps the existing replacement.
        /// </summary>
        public void Add(string ProfileName, string FindChars, string ReplaceChars)
        {
            DataRow r = m_MappingTable.Rows.Find(new object[] { ProfileName, FindChars });
            // The next MappingID is one more than the ID of the last row, or 1 for an empty table;
            // for example, a last ID of 7 gives 8. A deleted last row has no current values, so
            // its Original version is read instead.
            double m_iRowCounter = m_MappingTable.Rows.Count;
            if (m_iRowCounter == 0)
            {
                m_iRowCounter = 1;
            }
            else
            {
                DataRow r1 = m_MappingTable.Rows[m_MappingTable.Rows.Count - 1];
                if (r1.RowState == DataRowState.Deleted)
                {
                    m_iRowCounter = Convert.ToDouble(r1["MappingID", DataRowVersion.Original]) + 1;
                }
                else
                {
                    m_iRowCounter = Convert.ToDouble(r1["MappingID", DataRowVersion.Default]) + 1;
                }
            }
            if (r == null)
            {
                // The relation adds a foreign-key constraint, so the profile must already exist or
                // Rows.Add throws.
                r = m_MappingTable.NewRow();
                r["Name"] = ProfileName;
                // This explicit value replaces the number the AutoIncrement column would have
                // assigned.
                r["MappingID"] = m_iRowCounter;
                r["Chars"] = FindChars;
                r["Replace"] = ReplaceChars;
                m_MappingTable.Rows.Add(r);
                // This commits the whole Mappings table, which also removes any rows that Clear
                // had marked as deleted.
                m_MappingTable.AcceptChanges();
            }
        }

        /// <summary>
        /// The relation's default cascade rule also marks the profile's mappings as deleted;
        /// nothing is removed until AcceptChanges runs.
        /// </summary>
        public bool Delete(string ProfileName)
        {
            DataRow r = m_ProfilesTable.Rows.Find(ProfileName);
            if (r != null)
            {
                r.Delete();
                return true;
            }

            return false;

        }

        /// <summary>
        /// With an unknown profile, Mappings returns null and the foreach throws
        /// NullReferenceException.
        /// </summary>
        public void Clear(string ProfileName)
        {
            foreach (DataRow mappingEntry in Mappings(ProfileName))
            {
                mappingEntry.Delete();
            }
        }

        /// <summary>
        /// Creating the folders sits outside the try, so failures there reach the caller, while
        /// write errors are only logged. The file name is joined by plain concatenation, so
        /// ConfigFolderPath must end with a separator. The output is UTF-16 XML.
        /// </summary>
        public void Save(Boolean IsO365Template)
        {
            m_CharacterMappingProfilesDataset.AcceptChanges();

            if (!Directory.Exists(TaskManager.ConfigFolderPath))
            {
                Directory.CreateDirectory(TaskManager.ConfigFolderPath);
            }

            if (!Directory.Exists(TaskManager.BackupFolderPath))
            {
                Directory.CreateDirectory(TaskManager.BackupFolderPath);
            }

            XmlTextWriter w = null;
            try
            {
                if (IsO365Template == true)
                {
                    w = new XmlTextWriter(TaskManager.ConfigFolderPath + "Character Mapping Profiles O365.xml", System.Text.Encoding.Unicode);
                }
                else
                {
                    w = new XmlTextWriter(TaskManager.ConfigFolderPath + "Character Mapping Profiles.xml", System.Text.Encoding.Unicode);
                }
                m_CharacterMappingProfilesDataset.WriteXml(w);
            }
            catch (Exception Ex)
            {
                Logger.ActiveErrorLogWriter.WriteToLog(@"PreserveCharacters", @"Save", Ex.Message);
            }
            finally
            {
                // The writer is flushed and closed even after a failed write, as long as it was
                // created.
                if (w != null)
                {
                    w.Flush();
                    w.Close();
                    w = null;
                }
            }
        }

        /// <summary>
        /// The schema is declared before reading so that ReadXml maps the file's elements onto
        /// these columns.
        /// </summary>
        private void LoadProfiles(Boolean isO365Template)
        {
            m_CharacterMappingProfilesDataset = new DataSet("CharacterMappingProfilesDataset");
            m_ProfilesTable = m_CharacterMappingProfilesDataset.Tables.Add("Profiles");
            m_MappingTable = m_CharacterMappingProfilesDataset.Tables.Add("Mappings");

            // Name is stored as an XML attribute and is the primary key. DataSet comparisons
            // ignore case by default, so "Abc" and "abc" count as the same profile.
            m_ProfilesTable.Columns.Add(new DataColumn("Name", typeof(string), "", MappingType.Attribute));
            m_ProfilesTable.PrimaryKey = new DataColumn[] { m_ProfilesTable.Columns["Name"] };

            m_MappingTable.Columns.Add(new DataColumn("Name", typeof(string), "", MappingType.Hidden));
            m_MappingTable.Columns.Add(new DataColumn("MappingID", typeof(double), "", MappingType.Hidden));
            m_MappingTable.Columns.Add(new DataColumn("Chars", typeof(string), "", MappingType.Attribute));
            m_MappingTable.Columns.Add(new DataColumn("Replace", typeof(string), "", MappingType.Attribute));
            m_MappingTable.Columns["MappingID"].AutoIncrement = true;            
            // The composite key lets each profile hold a given find string once, while other
            // profiles may reuse it.
            m_MappingTable.PrimaryKey = new DataColumn[] { m_MappingTable.Columns["Name"], m_MappingTable.Columns["Chars"] };

            // Nested makes WriteXml put each mapping element inside its profile element, and
            // ReadXml fills the child Name column from that nesting.
            DataRelation reltn = new DataRelation("Profiles_Mappings", m_ProfilesTable.Columns["Name"], m_MappingTable.Columns["Name"]);
            reltn.Nested = true;

            m_CharacterMappingProfilesDataset.Relations.Add(reltn);

            // A malformed file makes ReadXml throw, and that exception escapes the constructor.
            if (isO365Template == true)
            {
                if (File.Exists(TaskManager.ConfigFolderPath + "Character Mapping Profiles O365.xml"))
                {
                    m_CharacterMappingProfilesDataset.ReadXml(TaskManager.ConfigFolderPath + "Character Mapping Profiles O365.xml");
                }
            }
            else
            {
                if (File.Exists(TaskManager.ConfigFolderPath + "Character Mapping Profiles.xml"))
                {
                    m_CharacterMappingProfilesDataset.ReadXml(TaskManager.ConfigFolderPath + "Character Mapping Profiles.xml");
                }
            }

        }

        /// <summary>
        /// The lookup goes through the primary key, so it ignores case in the same way as Add.
        /// </summary>
        public bool Exists(string ProfileName)
        {
            DataRow r = m_ProfilesTable.Rows.Find(ProfileName);
            if (r != null)
            {
                return true;
            }
            return false;
        }
    }
}
