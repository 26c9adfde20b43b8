/*
 * Keeps character-mapping profiles in a DataSet of two tables: profiles keyed by name, and
 * mappings keyed by profile and the characters to find. A nested relation named Profile_Mappings
 * links them, and both are loaded from CharacterMappingProfiles.xml when that file exists.
 * Profiles are listed, looked up and deleted through the profiles table, while a profile's
 * mappings are reached as child rows of its profile row. Deleting only marks rows, so Profiles
 * skips rows in the Deleted state.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.IO;
using System.Collections.ObjectModel;

namespace Pelvera
{
    namespace DMS
    {
        public class CharacterMappingToUpgrade
        {

            private DataSet m_CharacterMappingProfilesDataset = null;
            private DataTable m_ProfilesTable = null;
            private DataTable m_MappingTable = null;

            public CharacterMappingToUpgrade(string configpath)
            {
                LoadProfiles(configpath);
            }

            ~CharacterMappingToUpgrade()
            {
                m_ProfilesTable.Dispose();
                m_ProfilesTable = null;
                m_CharacterMappingProfilesDataset.Dispose();
                m_CharacterMappingProfilesDataset = null;
            }

            public ReadOnlyCollection<string> Profiles()
            {
                List<string> profiles = new List<string>();

                foreach (DataRow row in m_ProfilesTable.Rows)
                {
                    if (row.RowState == DataRowState.Deleted)
                        continue;
                    profiles.Add(row["Profile"].ToString());
                }
                return profiles.AsReadOnly();
            }

            /// <summary>
            /// Return the character Mappings of a specified Profile.
            /// </summary>
            public DataRow[] Mappings(string profile)
            {
                // Find searches the primary key. An unknown profile gives null rather than an
                // empty array, and Clear returns early on that null.
                DataRow profileRow = m_ProfilesTable.Rows.Find(profile);

                if (profileRow == null)
                    return null;

                return profileRow.GetChildRows("Profile_Mappings");
            }

            public void Add(string ProfileName)
            {
                // Adding a name that already exists violates the primary key and throws.
                m_ProfilesTable.Rows.Add(new object[] { ProfileName });
            }

            public void Add(string ProfileName, string FindChars, string ReplaceChars)
            {
                // An existing pair of profile and find characters leaves that mapping unchanged,
                // ReplaceChars included. The relation's foreign-key constraint requires the
                // profile row to exist before a mapping is added for it.
                DataRow mappingRow = m_MappingTable.Rows.Find(new object[] { ProfileName, FindChars });

                // Calculate new ID 
                DataRow lastRow;
                // The new ID is one more than the ID of the last physical row, or 1 for an empty
                // table, so a last ID of 7 gives 8. A deleted row can be read only through its
                // Original version, which is why the row state picks the version.
                double newID = m_MappingTable.Rows.Count;
                if (newID == 0)
                    newID = 1;
                else
                {
                    lastRow = m_MappingTable.Rows[m_MappingTable.Rows.Count - 1];

                    if (lastRow.RowState == DataRowState.Deleted)
                        newID = (Convert.ToDouble(lastRow["ID", DataRowVersion.Original]) + 1);
                    else
                        newID = (Convert.ToDouble(lastRow["ID", DataRowVersion.Default]) + 1);
                }

                if (mappingRow == null)
                {
                    mappingRow = m_MappingTable.NewRow();
                    mappingRow["Profile"] = ProfileName;
                    mappingRow["ID"] = newID;
                    mappingRow["CharToFind"] = FindChars;
                    mappingRow["CharToReplace"] = ReplaceChars;
                    m_MappingTable.Rows.Add(mappingRow);
                    // AcceptChanges commits every pending change in the mapping table, so mappings
                    // marked deleted by Clear are removed for good at this point.
                    m_MappingTable.AcceptChanges();
                }
            }

            public bool Delete(string ProfileName)
            {
                DataRow profileRow = m_ProfilesTable.Rows.Find(ProfileName);
                if (profileRow != null)
                {
                    // The relation's foreign key cascades deletes by default, so the profile's
                    // mappings are marked deleted along with it.
                    profileRow.Delete();
                    return true;
                }
                return false;
            }

            public void Clear(string ProfileName)
            {
                DataRow[] mappings = Mappings(ProfileName);
                if (mappings == null)
                    return;

                foreach (DataRow row in mappings)
                {
                    row.Delete();
                }
            }

            private void LoadProfiles(string configPath)
            {
                m_CharacterMappingProfilesDataset = new DataSet("CharacterMappingProfiles");

                m_ProfilesTable = m_CharacterMappingProfilesDataset.Tables.Add("CharacterMappingProfiles");
                m_MappingTable = m_CharacterMappingProfilesDataset.Tables.Add("Profile_Mappings");

                m_ProfilesTable.Columns.Add(new DataColumn("Profile", typeof(String), "", MappingType.Attribute));
                m_ProfilesTable.PrimaryKey = new DataColumn[] { m_ProfilesTable.Columns["Profile"] };

                // Profile and ID are hidden in the XML, where nesting under each profile element
                // carries the profile, while CharToFind and CharToReplace are written as
                // attributes.
                m_MappingTable.Columns.Add(new DataColumn("Profile", typeof(string), "", MappingType.Hidden));
                m_MappingTable.Columns.Add(new DataColumn("ID", typeof(double), "", MappingType.Hidden));
                m_MappingTable.Columns.Add(new DataColumn("CharToFind", typeof(string), "", MappingType.Attribute));
                m_MappingTable.Columns.Add(new DataColumn("CharToReplace", typeof(string), "", MappingType.Attribute));

                m_MappingTable.Columns["ID"].AutoIncrement = true;
                m_MappingTable.PrimaryKey = new DataColumn[] { m_MappingTable.Columns["Profile"], m_MappingTable.Columns["CharToFind"] };

                DataRelation characterMappingsRelation = new DataRelation("Profile_Mappings", m_ProfilesTable.Columns["Profile"], m_MappingTable.Columns["Profile"]);
                characterMappingsRelation.Nested = true;
                m_CharacterMappingProfilesDataset.Relations.Add(characterMappingsRelation);
                
                // configPath is joined to the file name as it stands, so it must end with a
                // directory separator; with no file the tables start empty.
                if (File.Exists(configPath + "CharacterMappingProfiles.xml"))
                {
                    m_CharacterMappingProfilesDataset.ReadXml(configPath + "CharacterMappingProfiles.xml");
                }
            }

            public bool Exists(string ProfileName)
            {
                DataRow profileRow = m_ProfilesTable.Rows.Find(ProfileName);
                return (profileRow != null) ? true : false;
            }
        }
    }
}
