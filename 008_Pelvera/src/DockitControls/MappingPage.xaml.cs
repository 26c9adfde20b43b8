/*
 * Builds a WPF page that lists mapping templates for file-share or SharePoint tasks, grouped by
 * the entries of a side menu (LbxMenu). The constructor creates the menu and one ItemPage and
 * writes default settings to disk. Each later menu selection reloads two lists from configuration
 * folders or profile stores, one on-premise and one O365, into the ItemPage collections and shows
 * that page in OptionsFrame. Before a switch, open edits on the ItemPage are saved; if saving
 * fails, the old selection is restored, with myChange stopping the selection handler from
 * reloading. Failures are written to the error log rather than thrown.
 */
namespace DockitControls
{
  using System;
  using System.Collections.ObjectModel;
  using System.IO;
  using System.Linq;
  using System.Windows;
  using System.Windows.Controls;
  using Pelvera.Windows.Application.Logging;
  using System.Collections.Generic;
  using Pelvera.DMS;
  using Pelvera.XPlica;
  using static Pelvera.XPlica.TaskManagerBase;
  using MappingSettings = Pelvera.XPlica.MappingSettings;
  using Pelvera.DMS.Controls;
  using DockitMigrator.View.DMSHome;
  using Page = System.Windows.Controls.Page;

  /// <summary>
  /// Interaction logic for MappingPage.xaml
  /// </summary>
  public partial class MappingPage : Page
  {
    /// <summary>
    /// Starts true so that the LoadNavigations call from the constructor builds the menu and
    /// ItemPage. The constructor then clears it, so every later call reuses what that first call
    /// built.
    /// </summary>
    private bool isLoaded = true;
    private TemplateType _templateType;
    private bool _isO365TemplateSelected;
    /// <summary>
    /// Menu models cached per template kind. LoadNavigations creates one on first use when nothing
    /// was assigned through FileShareMenu or SPMenu, and reuses it otherwise.
    /// </summary>
    private MetroMenu _fileShareMenu;
    private MetroMenu _SPMenu;
    /// <summary>
    /// The single ItemPage shown in OptionsFrame. It holds the two template collections and the
    /// current selection index, and it stays null until the first LoadNavigations call with
    /// isLoaded set.
    /// </summary>
    public ItemPage pageInitialised;
    /// <summary>
    /// Set just before LoadNavigations restores an old menu index, so the SelectionChanged event
    /// raised by that change skips reloading. LbxMenu_SelectionChanged clears it again after every
    /// event.
    /// </summary>
    public bool myChange;
    /// <summary>
    /// Menu index for Page_Loaded to select. A value of -1 means the first entry.
    /// </summary>
    private int selectedType = -1;

    /// <summary>
    /// Initializes a new instance of the <see cref="MappingPage"/> class.
    /// </summary>
    /// <param name="myType">The type.</param>
    public MappingPage(TemplateType myType, int selectedTemplateType)
    {
      // Must run first, because LoadNavigations uses the LbxMenu and OptionsFrame elements that
      // InitializeComponent creates.
      this.InitializeComponent();
      _templateType = myType;
      // isLoaded is still true here, so this call creates the menu and ItemPage, writes the
      // defaults and fills both lists.
      this.LoadNavigations(_templateType, selectedTemplateType);
      selectedType = selectedTemplateType;
      // From here on LoadNavigations only reloads the lists. Page_Loaded and menu selection
      // changes reuse the objects built above.
      isLoaded = false;
    }

    /// <summary>
    /// Gets or sets the type of the template.
    /// </summary>
    /// <value>
    /// The type of the template.
    /// </value>
    public TemplateType TemplateType
    {
      get => _templateType;
      set => _templateType = value;
    }

    /// <summary>
    /// Gets or sets a value indicating whether this instance is o365 template selected.
    /// </summary>
    /// <value>
    ///   <c>true</c> if this instance is o365 template selected; otherwise, <c>false</c>.
    /// </value>
    public bool IsO365TemplateSelected
    {
      get => _isO365TemplateSelected;
      set => _isO365TemplateSelected = value;
    }

    /// <summary>
    /// Gets or sets the file share menu.
    /// </summary>
    /// <value>
    /// The file share menu.
    /// </value>
    public MetroMenu FileShareMenu
    {
      get => _fileShareMenu;
      set => _fileShareMenu = value;
    }

    /// <summary>
    /// Gets or sets the menu.
    /// </summary>
    /// <value>
    /// The menu.
    /// </value>
    public MetroMenu SPMenu
    {
      get => _SPMenu;
      set => _SPMenu = value;
    }

    /// <summary>
    /// Saves this instance.
    /// </summary>
    /// <returns></returns>
    public bool Save()
    {
      // Returns false only when the mapping editor on the ItemPage is visible and its SaveTemplate
      // reports failure. When the editor is hidden there is nothing to save, and the result is
      // true.
      if (this.pageInitialised.MappingContents.Visibility == Visibility.Visible)
      {
        if (this.pageInitialised.SaveTemplate() == false)
        {
          return false;
        }
      }

      return true;
    }

    /// <summary>
    /// Loads the navigations.
    /// </summary>
    /// <param name="type">The type.</param>
    public void LoadNavigations(TemplateType type, int sel)
    {
      try
      {
        MetroMenu metroMenu;
        // Receives the cached menu for the current template kind, or a new one. It is bound as the
        // DataContext of LbxMenu only on the first load.
        if (isLoaded)
        {
          // FileShare uses _fileShareMenu. Every other TemplateType shares _SPMenu.
          if (type == TemplateType.FileShare)
          {
            if (_fileShareMenu != null)
            {
              metroMenu = _fileShareMenu;
            }
            else
            {
              metroMenu = new MetroMenu(type);
              _fileShareMenu = metroMenu;
            }
          }
          else
          {
            if (_SPMenu != null)
            {
              metroMenu = _SPMenu;
            }
            else
            {
              metroMenu = new MetroMenu(type);
              _SPMenu = metroMenu;
            }
          }

          // The ItemPage gets a back reference to this page through MyParent, so it can reach this
          // page's members.
          pageInitialised = new ItemPage();
          pageInitialised.MyParent = this;
          this.LbxMenu.DataContext = metroMenu;
          // Writes the default settings and character mappings before any list is read, so the
          // lists read below already include them.
          this.LoadDefaults();
        }

        // If the editor is open and saving fails, the menu index goes back to the one the ItemPage
        // recorded, and the lists stay as they are. The && stops SaveTemplate from being called
        // when the editor is hidden.
        if (this.pageInitialised.MappingContents.Visibility == Visibility.Visible && !this.pageInitialised.SaveTemplate())
        {
          myChange = true;
          // Changing SelectedIndex raises LbxMenu_SelectionChanged. Because myChange is true, that
          // handler does not reload, and it then clears the flag.
          this.LbxMenu.SelectedIndex = this.pageInitialised.CurentIndex;
          return;
        }

        // A sel of -1 selects the first menu entry. For example, Page_Loaded passes selectedType
        // -1, which gives index 0. Setting a different index here also raises
        // LbxMenu_SelectionChanged, which calls this method again unless myChange is set.
        this.LbxMenu.SelectedIndex = (sel == -1 ? 0 : sel);
        // Both collections are emptied before they are refilled, so a list never mixes entries
        // from two menu sections.
        this.pageInitialised.MappingCollection.Clear();
        this.pageInitialised.O365MappingCollection.Clear();
        // The menu item's Title selects the folder or profile store to read. With no item
        // selected, the LocalTemplates title is used.
        ObservableCollection<MappingModel> templates = this.Loadtemplates(type, LbxMenu.SelectedItem == null ? SharedConstants.LocalTemplates : (LbxMenu.SelectedItem as MetroMenuItem).Title);
        ObservableCollection<MappingModel> online365templates =
          this.LoadO365Templates(type, LbxMenu.SelectedItem == null ? SharedConstants.LocalTemplates : (LbxMenu.SelectedItem as MetroMenuItem).Title);

        if (this.LbxMenu.SelectedItem != null)
        {
          // The Online tab is hidden for SharePoint local templates, SharePoint value mappings and
          // file-share renaming mappings. Every other menu entry shows it.
          if ((type == TemplateType.SharePoint && (LbxMenu.SelectedItem as MetroMenuItem).Title == SharedConstants.LocalTemplates) ||
                (type == TemplateType.SharePoint && (LbxMenu.SelectedItem as MetroMenuItem).Title == SharedConstants.ValueMappingsTitle) ||
                (type == TemplateType.FileShare && (LbxMenu.SelectedItem as MetroMenuItem).Title == SharedConstants.RenamingMappingsTitle))
          {
            this.pageInitialised.OnlineTab.Visibility = Visibility.Collapsed;
            // If the hidden tab was the active one, the On-premise tab is selected, so no
            // collapsed tab is left active.
            if (this.pageInitialised.OnlineTab.IsSelected)
            {
              this.pageInitialised.OnPremiseTab.IsSelected = true;
            }
          }
          else
          {
            this.pageInitialised.OnlineTab.Visibility = Visibility.Visible;
          }
        }

        // Items are added one at a time into the existing collections, not by replacing them, so
        // anything bound to MappingCollection and O365MappingCollection keeps the same instances.
        foreach (var model in templates)
        {
          this.pageInitialised.MappingCollection.Add(model);
        }

        foreach (var model in online365templates)
        {
          this.pageInitialised.O365MappingCollection.Add(model);
        }

        // Navigates to the same ItemPage instance each time, so it keeps its state between menu
        // switches.
        this.OptionsFrame.NavigationService.Navigate(this.pageInitialised);
        // Puts a Default entry at the top when the list has none. For example, a list holding only
        // "A" and "B" becomes Default, A, B; an empty list becomes just Default; a list that
        // already has Default stays as it is.
        if (this.pageInitialised.MappingCollection.Count() == 0 || (this.pageInitialised.MappingCollection.Count() > 0 && this.pageInitialised.MappingCollection.Where(z => z.SettingsName == SharedConstants.Default).Select(r => r).Count() == 0))
        {
          MappingModel model = new MappingModel();
          model.SettingsName = SharedConstants.Default;
          // Geometry markup drawn as the icon of the inserted Default entry. The O365 list below
          // uses the same string.
          model.PathData = @"F1 M 38,19L 57,19L 57,38L 38,38L 38,19 Z M 38,0L 57,0L 57,17.9999L 38,17.9999L 38,0 Z M 0,0L 19,0L 19,19L 0,19L 0,0 Z M 0,20.0001L 19,20.0001L 19,39.0001L 0,39.0001L 0,20.0001 Z M 38,57L 57,57L 57,76L 38,76L 38,57 Z M 19,76.0001L 38,76.0001L 38,95.0001L 19,95.0001L 19,76.0001 Z M 0,95L 19,95L 19,114L 0,114L 0,95 Z M 19,38L 38,38L 38,57L 19,57L 19,38 Z";
          this.pageInitialised.MappingCollection.Insert(0, model);
        }

        // Same rule for the O365 list, checked on its own, so each list gets at most one added
        // Default entry.
        if (this.pageInitialised.O365MappingCollection.Count() == 0 || (this.pageInitialised.O365MappingCollection.Count() > 0 && this.pageInitialised.O365MappingCollection.Where(z => z.SettingsName == SharedConstants.Default).Select(r => r).Count() == 0))
        {
          MappingModel model = new MappingModel();
          model.SettingsName = SharedConstants.Default;
          model.PathData = @"F1 M 38,19L 57,19L 57,38L 38,38L 38,19 Z M 38,0L 57,0L 57,17.9999L 38,17.9999L 38,0 Z M 0,0L 19,0L 19,19L 0,19L 0,0 Z M 0,20.0001L 19,20.0001L 19,39.0001L 0,39.0001L 0,20.0001 Z M 38,57L 57,57L 57,76L 38,76L 38,57 Z M 19,76.0001L 38,76.0001L 38,95.0001L 19,95.0001L 19,76.0001 Z M 0,95L 19,95L 19,114L 0,114L 0,95 Z M 19,38L 38,38L 38,57L 19,57L 19,38 Z";
          this.pageInitialised.O365MappingCollection.Insert(0, model);
        }

        this.pageInitialised.InvalidateUI();
      }
      catch (Exception ex)
      {
        // Any failure above is only logged. The collections may then be left empty or partly
        // filled.
        ErrorLog.ActiveErrorLogWriter.WriteToLog(SharedConstants.DockitSettings, SharedConstants.LoadNavigationFailed, ex.Message);
      }
    }

    private void SettingsBackButton_Click(object sender, RoutedEventArgs e)
    {
    }

    /// <summary>
    /// Loads the defaults.
    /// </summary>
    private void LoadDefaults()
    {
      try
      {
        // FileShare seeds column defaults and then the character mapping profiles. Every other
        // TemplateType seeds only the XPlica metadata defaults. Exceptions from any of them are
        // logged here.
        if (this.TemplateType == TemplateType.FileShare)
        {
          this.LoadDockitColumnDeafults();
          this.LoadDefaultCharacterMapping();
        }
        else
        {
          this.LoadXplicaColumnMappingDefaults();
        }
      }
      catch (Exception ex)
      {
        ErrorLog.ActiveErrorLogWriter.WriteToLog(SharedConstants.DockitSettings, SharedConstants.LoadDefaultsFailed, ex.Message);
      }
    }

    /// <summary>
    /// Loads xplica column mapping settings
    /// </summary>
    private void LoadXplicaColumnMappingDefaults()
    {
      try
      {
        // Despite its name, this flag records whether a file for the DefaultSettings name was
        // found in ColumnMappingFolderPath.
        bool isFolderPathExist = false;
        if (Directory.Exists(ColumnMappingFolderPath))
        {
          string[] files = Directory.GetFiles(ColumnMappingFolderPath);
          if (files.Length > 0)
          {
            foreach (string file in files)
            {
              // Both extension constants are removed from the file name before the comparison,
              // which ignores case. A file named like DefaultSettings in different case, with
              // either extension, therefore counts as present.
              if (new FileInfo(file).Name.Replace(SharedConstants.xml, "").Replace(SharedConstants.XmlEntension, "").Equals(SharedConstants.DefaultSettings, StringComparison.CurrentCultureIgnoreCase))
              {
                isFolderPathExist = true;
              }
            }
          }
        }

        // Defaults are written only when no such file exists, so an existing default file,
        // including any edits to it, is never overwritten.
        if (!isFolderPathExist)
        {
          MappingSettings mappingSettings = MappingSettings.CreateInstance(SharedConstants.DefaultSettings, false);

          mappingSettings.MetadataSettings.ImportFileCreatedDate = true;
          // Each common options value is converted through GetCommonEnumValues, with the number
          // given in each call, and cast to the metadata-specific enum type. Each date field gets
          // the Sourcefile option.
          mappingSettings.MetadataSettings.FileCreatedDateOptions = (MetadataSystemDateUpdateOptions)MappingSettings.GetCommonEnumValues(SystemDateUpdateOptions.Sourcefile, 1);
          mappingSettings.MetadataSettings.FileCreatedDate = SharedConstants.FileCreatedDate;
          mappingSettings.MetadataSettings.AlternateFileCreatedDate = SharedConstants.OneNineZeroZeroOneOneZeroOneOTwelveFRirtyOne;
          mappingSettings.MetadataSettings.ImportFileModifiedDate = true;
          mappingSettings.MetadataSettings.FileModifiedDateOptions = (MetadataSystemDateUpdateOptions)MappingSettings.GetCommonEnumValues(SystemDateUpdateOptions.Sourcefile, 1);
          mappingSettings.MetadataSettings.FileModifiedDate = SharedConstants.FileModifiedDate;
          mappingSettings.MetadataSettings.AlternateFileModifiedDate = SharedConstants.OneNineZeroZeroOneOneZeroOneOTwelveFRirtyOne;

          mappingSettings.MetadataSettings.ImportFolderCreatedDate = true;
          mappingSettings.MetadataSettings.FolderCreatedDateOptions = (MetadataSystemDateUpdateOptions)MappingSettings.GetCommonEnumValues(SystemDateUpdateOptions.Sourcefile, 1);
          mappingSettings.MetadataSettings.FolderCreatedDate = SharedConstants.FileCreatedDate;
          mappingSettings.MetadataSettings.AlternateFolderCreatedDate = SharedConstants.OneNineZeroZeroOneOneZeroOneOTwelveFRirtyOne;
          mappingSettings.MetadataSettings.ImportFolderModifiedDate = true;
          mappingSettings.MetadataSettings.FolderModifiedDateOptions = (MetadataSystemDateUpdateOptions)MappingSettings.GetCommonEnumValues(SystemDateUpdateOptions.Sourcefile, 1);
          mappingSettings.MetadataSettings.FolderModifiedDate = SharedConstants.FileModifiedDate;
          mappingSettings.MetadataSettings.AlternateFolderModifiedDate = SharedConstants.OneNineZeroZeroOneOneZeroOneOTwelveFRirtyOne;

          // Each created-by and modified-by field gets the TargetUser option. All alternate values
          // use the same SharedConstants.OneNineZeroZeroOneOneZeroOneOTwelveFRirtyOne.
          mappingSettings.MetadataSettings.ImportFileCreatedBy = true;
          mappingSettings.MetadataSettings.FileCreatedBy = SharedConstants.FileCreatedBy;
          mappingSettings.MetadataSettings.FileCreatedByOptions = (MetadataSystemUserUpdateOptions)MappingSettings.GetCommonEnumValues(SystemUserUpdateOptions.TargetUser, 2);
          mappingSettings.MetadataSettings.AlternateFileCreatedBy = SharedConstants.OneNineZeroZeroOneOneZeroOneOTwelveFRirtyOne;

          mappingSettings.MetadataSettings.ImportFolderCreatedBy = true;
          mappingSettings.MetadataSettings.FolderCreatedBy = SharedConstants.FileCreatedBy;
          mappingSettings.MetadataSettings.FolderCreatedByOptions = (MetadataSystemUserUpdateOptions)MappingSettings.GetCommonEnumValues(SystemUserUpdateOptions.TargetUser, 2);
          mappingSettings.MetadataSettings.AlternateFolderCreatedBy = SharedConstants.OneNineZeroZeroOneOneZeroOneOTwelveFRirtyOne;

          mappingSettings.MetadataSettings.ImportFileModifiedBy = true;
          mappingSettings.MetadataSettings.FileModifiedBy = SharedConstants.FileModifiedBy;
          mappingSettings.MetadataSettings.FileModifiedByOptions = (MetadataSystemUserUpdateOptions)MappingSettings.GetCommonEnumValues(SystemUserUpdateOptions.TargetUser, 2);
          mappingSettings.MetadataSettings.AlternateFileModifiedBy = SharedConstants.OneNineZeroZeroOneOneZeroOneOTwelveFRirtyOne;

          mappingSettings.MetadataSettings.ImportFolderModifiedBy = true;
          mappingSettings.MetadataSettings.FolderModifiedBy = SharedConstants.FileModifiedBy;
          mappingSettings.MetadataSettings.FolderModifiedByOptions = (MetadataSystemUserUpdateOptions)MappingSettings.GetCommonEnumValues(SystemUserUpdateOptions.TargetUser, 2);
          mappingSettings.MetadataSettings.AlternateFolderModifiedBy = SharedConstants.OneNineZeroZeroOneOneZeroOneOTwelveFRirtyOne;

          // The content type and check-in comment fields both use the IfBlankorNotExists option,
          // each converted with its own number.
          mappingSettings.MetadataSettings.FileContentType = SharedConstants.FileContentType;
          mappingSettings.MetadataSettings.FileContentTypeOption = (MetadataContentTypeOptions)MappingSettings.GetCommonEnumValues(ContentTypeOptions.IfBlankorNotExists, 3);
          mappingSettings.MetadataSettings.AlternateFileContentType = SharedConstants.OneNineZeroZeroOneOneZeroOneOTwelveFRirtyOne;

          mappingSettings.MetadataSettings.FolderContentType = SharedConstants.FileContentType;
          mappingSettings.MetadataSettings.FolderContentTypeOption = (MetadataContentTypeOptions)MappingSettings.GetCommonEnumValues(ContentTypeOptions.IfBlankorNotExists, 3);
          mappingSettings.MetadataSettings.AlternateFolderContentType = SharedConstants.OneNineZeroZeroOneOneZeroOneOTwelveFRirtyOne;

          mappingSettings.MetadataSettings.CheckInComments = SharedConstants.FileCheckInComments;
          mappingSettings.MetadataSettings.CheckInCommentOption = (MetadataCheckInCommentOptions)MappingSettings.GetCommonEnumValues(CheckInCommentOptions.IfBlankorNotExists, 4);
          mappingSettings.MetadataSettings.AlternateCheckInComments = SharedConstants.OneNineZeroZeroOneOneZeroOneOTwelveFRirtyOne;

          mappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDate = SharedConstants.DiscussionBoardLastUpdatedDate;
          mappingSettings.MetadataSettings.DiscussionBoardLastUpdatedDateOptions = (MetadataSystemDateUpdateOptions)MappingSettings.GetCommonEnumValues(SystemDateUpdateOptions.Sourcefile, 1);
          mappingSettings.MetadataSettings.ImportDiscussionBoardLastUpdatedDate = true;
          mappingSettings.MetadataSettings.AlternateDiscussionBoardLastUpdatedDate = SharedConstants.OneNineZeroZeroOneOneZeroOneOTwelveFRirtyOne;

          // Saves the new default settings in a single write, after all fields are set.
          mappingSettings.Save();
        }
      }
      catch (Exception ex)
      {
        ErrorLog.ActiveErrorLogWriter.WriteToLog(SharedConstants.DockitSettings, SharedConstants.LoadXplicaColumnMappingDefaultsFailed, ex.Message);
      }
    }

    /// <summary>
    /// Created on first use by LoadDefaultCharacterMapping and kept for later calls on this page.
    /// </summary>
    CharacterMapping m_CharacterMapping;

    /// <summary>
    /// Loads the default character mapping.
    /// </summary>
    private void LoadDefaultCharacterMapping()
    {
      if (m_CharacterMapping == null)
      {
        m_CharacterMapping = new CharacterMapping(false);
      }

      // Each of these characters is escaped and mapped to BlankSpace in both the default profile
      // and the content mapping profile.
      List<string> supportedcharacters = new List<string>() { SharedConstants.BackSlash, SharedConstants.Space, SharedConstants.Hash, SharedConstants.Tilde, SharedConstants.LeftCurlyBarace, SharedConstants.RightCurlyBarace, SharedConstants.LeftBracket, SharedConstants.RightBracket,
                                                                     SharedConstants.ForwardSlash, SharedConstants.Underscore, SharedConstants.Pipe, SharedConstants.Colon, SharedConstants.SemiColon, SharedConstants.Star, SharedConstants.QuestionSymbol, SharedConstants.Quotation, SharedConstants.Comma };
      // Each of these is added unescaped, and only to the content mapping profile.
      List<string> commaissupportedcharacters = new List<string>() { SharedConstants.LessThan, SharedConstants.GreaterThan, SharedConstants.At, SharedConstants.Percentage,
                                                                        SharedConstants.Period, SharedConstants.Plus, SharedConstants.Ampersand, SharedConstants.InvalidCharacter1, SharedConstants.InvalidCharacter2,
                                                                        SharedConstants.InvalidCharacter3, SharedConstants.InvalidCharacter4, SharedConstants.InvalidCharacter5, SharedConstants.InvalidCharacter6,
                                                                        SharedConstants.InvalidCharacter7, SharedConstants.InvalidCharacter8, SharedConstants.InvalidCharacter9, SharedConstants.InvalidCharacter10,
                                                                        SharedConstants.InvalidCharacter11, SharedConstants.InvalidCharacter12, SharedConstants.InvalidCharacter13, SharedConstants.InvalidCharacter14,
                                                                        SharedConstants.InvalidCharacter15};
      try
      {
        // Each profile check has its own try, so a failure is logged with that profile's name and
        // does not skip the other profile.
        if (!m_CharacterMapping.Profiles().Contains(SharedConstants.DefaultProfileName))
        {
          m_CharacterMapping.Add(SharedConstants.DefaultProfileName);
        }
      }
      catch (Exception ex)
      {
        ErrorLog.ActiveErrorLogWriter.WriteToLog(SharedConstants.DockitSettings, SharedConstants.LoadDefaultCharacterMappingFailed, SharedConstants.DefaultProfileName, ex.Message);
      }

      try
      {
        if (!m_CharacterMapping.Profiles().Contains(SharedConstants.ContentMappingProfileName))
        {
          m_CharacterMapping.Add(SharedConstants.ContentMappingProfileName);
        }
      }
      catch (Exception ex)
      {
        ErrorLog.ActiveErrorLogWriter.WriteToLog(SharedConstants.DockitSettings, SharedConstants.LoadDefaultCharacterMappingFailed, SharedConstants.ContentMappingProfileName, ex.Message);
      }

      // Both profiles are cleared, deleted and added again on every call. Whatever they held
      // before is replaced by the entries built below. Exceptions from here on go to the catch in
      // LoadDefaults.
      m_CharacterMapping.Clear(SharedConstants.DefaultProfileName);
      m_CharacterMapping.Delete(SharedConstants.DefaultProfileName);
      m_CharacterMapping.Add(SharedConstants.DefaultProfileName);
      m_CharacterMapping.Clear(SharedConstants.ContentMappingProfileName);
      m_CharacterMapping.Delete(SharedConstants.ContentMappingProfileName);
      m_CharacterMapping.Add(SharedConstants.ContentMappingProfileName);

      // Every occurrence of these characters gets the BackSlash constant put in front of it.
      // BackSlash is listed first, so backslashes already in a name are escaped before the later
      // replacements add new ones; later in the list, the added backslashes would be escaped
      // again.
      string[] replaysourcecharacters = new string[] { SharedConstants.BackSlash, SharedConstants.Comma, SharedConstants.Underscore, SharedConstants.Pipe, SharedConstants.Star, SharedConstants.SpecialCharacter1, SharedConstants.SpecialCharacter2,
                                                  SharedConstants.SpecialCharacter3, SharedConstants.SpecialCharacter4, SharedConstants.SpecialCharacter5, SharedConstants.ForwardSlash, SharedConstants.LeftCurlyBarace, SharedConstants.Tilde, SharedConstants.SpecialCharacter6,
                                                  SharedConstants.SpecialCharacter7, SharedConstants.SpecialCharacter8, SharedConstants.Colon, SharedConstants.SemiColon};
      foreach (string badCharacter in supportedcharacters)
      {
        string scName = badCharacter;
        // When the name is exactly Tilde, every listed character is escaped. When the name only
        // starts or ends with Tilde, Tilde itself is left unescaped and the other characters are
        // still escaped.
        if ((scName.StartsWith(SharedConstants.Tilde)) || (scName.EndsWith(SharedConstants.Tilde)))
        {
          foreach (string character in replaysourcecharacters)
          {
            if ((scName == SharedConstants.Tilde) || (character != SharedConstants.Tilde))
            {
              scName = scName.Replace(character, SharedConstants.BackSlash + character);
            }
          }
        }
        else if ((scName.StartsWith(SharedConstants.LeftCurlyBarace)) || (scName.EndsWith(SharedConstants.LeftCurlyBarace)))
        {
          foreach (string character in replaysourcecharacters)
          {
            // The same rule applies to LeftCurlyBarace. It is escaped only when the whole name is
            // that one character.
            if ((scName == SharedConstants.LeftCurlyBarace) || (character != SharedConstants.LeftCurlyBarace))
            {
              scName = scName.Replace(character, SharedConstants.BackSlash + character);
            }
          }
        }
        else
        {
          // All other names have every listed character escaped.
          foreach (string character in replaysourcecharacters)
          {
            scName = scName.Replace(character, SharedConstants.BackSlash + character);
          }
        }

        // The escaped name is the source in both profiles, and BlankSpace is its replacement.
        m_CharacterMapping.Add(SharedConstants.DefaultProfileName, scName, SharedConstants.BlankSpace);
        m_CharacterMapping.Add(SharedConstants.ContentMappingProfileName, scName, SharedConstants.BlankSpace);
      }

      foreach (string badCharacter in commaissupportedcharacters)
      {

        // Added without escaping, and only to the content mapping profile.
        m_CharacterMapping.Add(SharedConstants.ContentMappingProfileName, badCharacter, SharedConstants.BlankSpace);
      }

      // Saves both rebuilt profiles in one call, after all entries are added.
      m_CharacterMapping.Save(false);
    }

    /// <summary>
    /// Loads the dockit column deafults.
    /// </summary>
    private void LoadDockitColumnDeafults()
    {
      try
      {
        // Set only when a subfolder of ColumnMappingFolderPath holds the DockitID settings file.
        bool isFolderPathExist = false;
        if (Directory.Exists(Pelvera.XPlica.TaskManagerBase.ColumnMappingFolderPath))
        {
          String[] subfolders = Directory.GetDirectories(ColumnMappingFolderPath);
          if (subfolders.Length > 0)
          {
            foreach (string subfolder in subfolders)
            {
              DirectoryInfo directory = new DirectoryInfo(subfolder);
              // Only the first file that GetFiles returns is checked. The order of GetFiles is not
              // guaranteed, so a subfolder holding several files may not be matched.
              string firstFile = Directory.GetFiles(subfolder).FirstOrDefault();
              var file = firstFile != null ? new FileInfo(firstFile) : null;
              // The file name, without its extension constants, must equal the folder name exactly
              // (case-sensitive) and must also equal DockitIDSettingName ignoring case. A missing
              // file fails the check.
              if ((file != null) && (file.Name.Replace(SharedConstants.xml, "").Replace(SharedConstants.XmlEntension, "") == directory.Name) && file.Name.Replace(SharedConstants.xml, "").Replace(SharedConstants.XmlEntension, "").Equals(SharedConstants.DockitIDSettingName, StringComparison.CurrentCultureIgnoreCase))
              {
                isFolderPathExist = true;
              }
            }
          }
        }

        if (!isFolderPathExist)
        {
          // When the folder is missing or no subfolder matches, new settings are created with
          // three file-property columns: DockitID, created date and modified date. They are saved
          // once.
          Pelvera.DMS.Controls.MappingSettings mappingSettings = Pelvera.DMS.Controls.MappingSettings.CreateInstance(SharedConstants.DockitIDSettingName, false);
          mappingSettings.ColumnMapping.Columns.Add(new Pelvera.DMS.Controls.MappingColumns(SharedConstants.DockitID, SharedConstants.FileProperties, SharedConstants.DockitID, ""));
          mappingSettings.ColumnMapping.Columns.Add(new Pelvera.DMS.Controls.MappingColumns(SharedConstants.FileCreatedDate, SharedConstants.FileProperties, SharedConstants.FileCreatedDateInformation, ""));
          mappingSettings.ColumnMapping.Columns.Add(new Pelvera.DMS.Controls.MappingColumns(SharedConstants.FileModifiedDate, SharedConstants.FileProperties, SharedConstants.FileModifiedInformation, ""));
          mappingSettings.Save();
        }
      }
      catch (Exception ex)
      {
        ErrorLog.ActiveErrorLogWriter.WriteToLog(SharedConstants.DockitSettings, SharedConstants.LoadDockitColumnDeafultsFailed, ex.Message);
      }
    }

    /// <summary>
    /// Loads the templates.
    /// </summary>
    /// <param name="tasktype">The tasktype.</param>
    /// <returns></returns>
    private ObservableCollection<MappingModel> Loadtemplates(TemplateType tasktype, string MappingName)
    {
      try
      {
        // Filled by the branch that matches tasktype and MappingName. It is returned only when
        // that branch's folder exists or its store has profiles. All other cases fall through to
        // the empty collection at the end.
        ObservableCollection<MappingModel> collection = new ObservableCollection<MappingModel>();

        if (tasktype == TemplateType.FileShare)
        {
          // File-share local templates are folders, not files. Each subfolder of the settings
          // templates folder becomes one entry named after the folder.
          if (MappingName == SharedConstants.LocalTemplates)
          {
            if (Directory.Exists(ConfigFolderPath + SharedConstants.SettingsTemplates))
            {
              String[] subfolders = Directory.GetDirectories(ConfigFolderPath + SharedConstants.SettingsTemplates);
              foreach (String subfolder in subfolders)
              {
                DirectoryInfo directory = new DirectoryInfo(subfolder);
                String directoryName = directory.Name;
                // The path is built from the folder name. For a subfolder "Alpha", Mappingpath is
                // its full path, then BackSlash, then "Alpha", then XmlEntension.
                collection.Add(new MappingModel()
                {
                  PathData = MetroMenuResources.Logo.Reports.ToString(),
                  SettingsName = directoryName,
                  Mappingpath = directory.FullName + SharedConstants.BackSlash + directory.Name + SharedConstants.XmlEntension,
                });
              }

              return collection;
            }
          }
          else if (MappingName == SharedConstants.ContentMappingsTitle)
          {
            if (Directory.Exists(ConfigFolderPath + SharedConstants.ContentMappingSubFolderName))
            {
              if (Directory.Exists(ConfigFolderPath + SharedConstants.ContentMappingSubFolderName))
              {
                foreach (String file in Directory.GetFiles(ConfigFolderPath + SharedConstants.ContentMappingSubFolderName))
                {
                  FileInfo templateXMLFile = new FileInfo(file);
                  // Replace removes every occurrence of the extension text, not only the last one.
                  // "Plan.xml" becomes "Plan", and "a.xml.xml" becomes "a".
                  string templateName = templateXMLFile.Name.Replace(templateXMLFile.Extension, "");
                  collection.Add(new MappingModel()
                  {
                    PathData = MetroMenuResources.Logo.User.ToString(),
                    SettingsName = templateName,
                    Mappingpath = templateXMLFile.FullName
                  });
                }
              }

              return collection;
            }
          }
          else if (MappingName == SharedConstants.ColumnMappingsTitle)
          {
            if (Directory.Exists(ConfigFolderPath + SharedConstants.ColumnMappingSubFolderName))
            {
              foreach (String file in Directory.GetFiles(ConfigFolderPath + SharedConstants.ColumnMappingSubFolderName))
              {
                FileInfo templateXMLFile = new FileInfo(file);
                string templateName = templateXMLFile.Name.Replace(templateXMLFile.Extension, "");
                collection.Add(new MappingModel()
                {
                  PathData = MetroMenuResources.Logo.Domain.ToString(),
                  SettingsName = templateName,
                  Mappingpath = templateXMLFile.FullName
                });
              }

              return collection;
            }
          }
          else if (MappingName == SharedConstants.PermissionMappingsTitle)
          {
            if (Directory.Exists(ConfigFolderPath + SharedConstants.PermissionMappingSubFolderName))
            {
              foreach (String file in Directory.GetFiles(ConfigFolderPath + SharedConstants.PermissionMappingSubFolderName))
              {
                FileInfo templateXMLFile = new FileInfo(file);
                string templateName = templateXMLFile.Name.Replace(templateXMLFile.Extension, "");
                collection.Add(new MappingModel()
                {
                  PathData = MetroMenuResources.Logo.PermissionNew.ToString(),
                  SettingsName = templateName,
                  Mappingpath = templateXMLFile.FullName
                });
              }

              return collection;
            }
          }
          else if (MappingName == SharedConstants.RenamingMappingsTitle)
          {
            // Renaming mappings are read from the profiles of a CharacterMapping built with false.
            // The profile name serves as both the name and the path. With no profiles, the empty
            // collection is returned.
            CharacterMapping characterMapping = new CharacterMapping(false);
            if (characterMapping.Profiles().Count > 0)
            {
              foreach (string file in characterMapping.Profiles())
              {
                collection.Add(new MappingModel()
                {
                  PathData = MetroMenuResources.Logo.Renaming.ToString(),
                  SettingsName = file,
                  Mappingpath = file,
                });
              }

              return collection;
            }
          }
        }
        else
        {
          if (MappingName == SharedConstants.LocalTemplates)
          {
            // SharePoint local templates are the files directly in ColumnMappingFolderPath. They
            // are read through DirectoryInfo, which gives the same Name, Extension and FullName
            // values for a file path.
            if (Directory.Exists(ColumnMappingFolderPath))
            {
              foreach (String file in Directory.GetFiles(ColumnMappingFolderPath))
              {
                DirectoryInfo templateDirectory = new DirectoryInfo(file);
                string templateName = templateDirectory.Name.Replace(templateDirectory.Extension, "");
                collection.Add(new MappingModel()
                {
                  PathData = SharedConstants.TemplatePathData,
                  SettingsName = templateName,
                  Mappingpath = templateDirectory.FullName,
                });
              }

              return collection;
            }
          }
          else if (MappingName == SharedConstants.ContentMappingsTitle)
          {
            // Path.Combine gets one string that is already joined here, so it adds no separator
            // between ConfigFolderPath and the subfolder constant. The same holds for the other
            // single-argument Path.Combine calls below.
            if (Directory.Exists(Path.Combine(ConfigFolderPath + SharedConstants.XplicaContentMappingFolderName)))
            {
              foreach (String file in Directory.GetFiles(Path.Combine(ConfigFolderPath + SharedConstants.XplicaContentMappingSubFolderName)))
              {
                FileInfo templateXMLFile = new FileInfo(file);
                string templateName = templateXMLFile.Name.Replace(templateXMLFile.Extension, "");
                collection.Add(new MappingModel()
                {
                  PathData = MetroMenuResources.Logo.User.ToString(),
                  SettingsName = templateName,
                  Mappingpath = templateXMLFile.FullName
                });
              }

              return collection;
            }
          }
          else if (MappingName == SharedConstants.ColumnMappingsTitle)
          {
            if (Directory.Exists(Path.Combine(ConfigFolderPath + SharedConstants.XplicaColumnMappingSubFolderName)))
            {
              foreach (String file in Directory.GetFiles(Path.Combine(ConfigFolderPath + SharedConstants.XplicaColumnMappingSubFolderName)))
              {
                FileInfo templateXMLFile = new FileInfo(file);
                string templateName = templateXMLFile.Name.Replace(templateXMLFile.Extension, "");
                collection.Add(new MappingModel()
                {
                  PathData = MetroMenuResources.Logo.Domain.ToString(),
                  SettingsName = templateName,
                  Mappingpath = templateXMLFile.FullName
                });
              }

              return collection;
            }
          }
          else if (MappingName == SharedConstants.PermissionMappingsTitle)
          {
            if (Directory.Exists(Path.Combine(ConfigFolderPath + SharedConstants.XplicaPermissionMappingSubFolderName)))
            {
              foreach (String file in Directory.GetFiles(Path.Combine(ConfigFolderPath + SharedConstants.XplicaPermissionMappingSubFolderName)))
              {
                FileInfo templateXMLFile = new FileInfo(file);
                string templateName = templateXMLFile.Name.Replace(templateXMLFile.Extension, "");
                collection.Add(new MappingModel()
                {
                  PathData = MetroMenuResources.Logo.PermissionNew.ToString(),
                  SettingsName = templateName,
                  Mappingpath = templateXMLFile.FullName
                });
              }

              return collection;
            }
          }
          else if (MappingName == SharedConstants.ReferenceMappingsTitle)
          {
            if (Directory.Exists(Path.Combine(ConfigFolderPath + SharedConstants.SiteListMappingsSubFolderName)))
            {
              foreach (String file in Directory.GetFiles(Path.Combine(ConfigFolderPath + SharedConstants.SiteListMappingsSubFolderName)))
              {
                FileInfo templateXMLFile = new FileInfo(file);
                string templateName = templateXMLFile.Name.Replace(templateXMLFile.Extension, "");
                collection.Add(new MappingModel()
                {
                  PathData = MetroMenuResources.Logo.SiteList.ToString(),
                  SettingsName = templateName,
                  Mappingpath = templateXMLFile.FullName
                });
              }

              return collection;
            }
          }
          else if (MappingName == SharedConstants.ValueMappingsTitle)
          {
            // Value mapping entries are profile names from DefaultReferenceMapping and have no
            // Mappingpath set.
            DefaultReferenceMapping valueMappings = new DefaultReferenceMapping(false);
            if (valueMappings.Profiles().Count > 0)
            {
              foreach (string file in valueMappings.Profiles())
              {
                collection.Add(new MappingModel()
                {
                  PathData = MetroMenuResources.Logo.temp3.ToString(),
                  SettingsName = file,
                });
              }

              return collection;
            }
          }
        }
      }
      catch (Exception ex)
      {
        ErrorLog.ActiveErrorLogWriter.WriteToLog(SharedConstants.DockitSettings, SharedConstants.LoadTemplatesFailed, ex.Message);
      }

      // Reached when the folder is missing, no profiles exist, the title matches no branch, or an
      // exception was logged.
      return new ObservableCollection<MappingModel>();
    }

    /// <summary>
    /// Loads O365 templates.
    /// </summary>
    /// <param name="tasktype">The tasktype.</param>
    /// <param name="MappingName"></param>
    /// <returns></returns>
    private ObservableCollection<MappingModel> LoadO365Templates(TemplateType tasktype, string MappingName)
    {
      try
      {
        // Mirrors Loadtemplates, but reads the O365 folders. Its CharacterMapping and
        // DefaultReferenceMapping stores are constructed with true instead of false.
        ObservableCollection<MappingModel> collection = new ObservableCollection<MappingModel>();

        if (tasktype == TemplateType.FileShare)
        {
          if (MappingName == SharedConstants.LocalTemplates)
          {
            if (Directory.Exists(ConfigFolderPath + SharedConstants.SettingsTemplates))
            {
              // Although SettingsTemplates is the folder tested above, files are read from
              // XplicaSettingsUnMappedTemplateName. If that folder does not exist, GetFiles
              // throws, and the catch below logs the error and returns an empty list.
              foreach (String file in Directory.GetFiles(Path.Combine(ConfigFolderPath, SharedConstants.XplicaSettingsUnMappedTemplateName)))
              {
                FileInfo templateXMLFile = new FileInfo(file);
                string templateName = templateXMLFile.Name.Replace(templateXMLFile.Extension, "");
                collection.Add(new MappingModel()
                {
                  PathData = MetroMenuResources.Logo.Reports.ToString(),
                  SettingsName = templateName,
                  Mappingpath = file,
                });
              }

              return collection;
            }
          }
          else if (MappingName == SharedConstants.ContentMappingsTitle)
          {
            if (Directory.Exists(ConfigFolderPath + SharedConstants.ContentMappingSubFolderName365))
            {
              if (Directory.Exists(ConfigFolderPath + SharedConstants.ContentMappingSubFolderName365))
              {
                foreach (String file in Directory.GetFiles(ConfigFolderPath + SharedConstants.ContentMappingSubFolderName365))
                {
                  FileInfo templateXMLFile = new FileInfo(file);
                  string templateName = templateXMLFile.Name.Replace(templateXMLFile.Extension, "");
                  collection.Add(new MappingModel()
                  {
                    PathData = MetroMenuResources.Logo.User.ToString(),
                    SettingsName = templateName,
                    Mappingpath = templateXMLFile.FullName
                  });
                }
              }

              return collection;
            }
          }

          else if (MappingName == SharedConstants.ColumnMappingsTitle)
          {
            if (Directory.Exists(ConfigFolderPath + SharedConstants.ColumnMappingSubFolderName365))
            {
              foreach (String file in Directory.GetFiles(ConfigFolderPath + SharedConstants.ColumnMappingSubFolderName365))
              {
                FileInfo templateXMLFile = new FileInfo(file);
                string templateName = templateXMLFile.Name.Replace(templateXMLFile.Extension, "");
                collection.Add(new MappingModel()
                {
                  PathData = MetroMenuResources.Logo.Domain.ToString(),
                  SettingsName = templateName,
                  Mappingpath = templateXMLFile.FullName
                });
              }

              return collection;
            }
          }
          else if (MappingName == SharedConstants.PermissionMappingsTitle)
          {
            if (Directory.Exists(ConfigFolderPath + SharedConstants.PermissionMappingSubFolderName365))
            {
              foreach (String file in Directory.GetFiles(ConfigFolderPath + SharedConstants.PermissionMappingSubFolderName365))
              {
                FileInfo templateXMLFile = new FileInfo(file);
                string templateName = templateXMLFile.Name.Replace(templateXMLFile.Extension, "");
                collection.Add(new MappingModel()
                {
                  PathData = MetroMenuResources.Logo.PermissionNew.ToString(),
                  SettingsName = templateName,
                  Mappingpath = templateXMLFile.FullName
                });
              }

              return collection;
            }
          }
          else if (MappingName == SharedConstants.RenamingMappingsTitle)
          {
            // Built with true, where the on-premise list passes false. Otherwise the same profile
            // enumeration is used.
            CharacterMapping characterMapping = new CharacterMapping(true);
            if (characterMapping.Profiles().Count > 0)
            {
              foreach (string file in characterMapping.Profiles())
              {
                collection.Add(new MappingModel()
                {
                  PathData = MetroMenuResources.Logo.Renaming.ToString(),
                  SettingsName = file,
                  Mappingpath = file,
                });
              }

              return collection;
            }
          }
        }
        else
        {
          if (MappingName == SharedConstants.LocalTemplates)
          {
            if (Directory.Exists(Path.Combine(ConfigFolderPath + SharedConstants.XplicaSettingsDefaultTemplateName365)))
            {
              foreach (String file in Directory.GetFiles(Path.Combine(ConfigFolderPath + SharedConstants.XplicaSettingsDefaultTemplateName365)))
              {
                FileInfo templateXMLFile = new FileInfo(file);
                string templateName = templateXMLFile.Name.Replace(templateXMLFile.Extension, "");
                collection.Add(new MappingModel()
                {
                  PathData = SharedConstants.TemplatePathData,
                  SettingsName = templateName,
                  Mappingpath = templateXMLFile.FullName
                });
              }

              return collection;
            }
          }
          else if (MappingName == SharedConstants.ContentMappingsTitle)
          {
            if (Directory.Exists(Path.Combine(ConfigFolderPath + SharedConstants.XplicaContentMappingSubFolderName365)))
            {
              foreach (String file in Directory.GetFiles(Path.Combine(ConfigFolderPath + SharedConstants.XplicaContentMappingSubFolderName365)))
              {
                FileInfo templateXMLFile = new FileInfo(file);
                string templateName = templateXMLFile.Name.Replace(templateXMLFile.Extension, "");
                collection.Add(new MappingModel()
                {
                  PathData = MetroMenuResources.Logo.User.ToString(),
                  SettingsName = templateName,
                  Mappingpath = templateXMLFile.FullName
                });
              }

              return collection;
            }
          }
          else if (MappingName == SharedConstants.ColumnMappingsTitle)
          {
            if (Directory.Exists(Path.Combine(ConfigFolderPath + SharedConstants.XplicaColumnMappingSubFolderName365)))
            {
              foreach (String file in Directory.GetFiles(Path.Combine(ConfigFolderPath + SharedConstants.XplicaColumnMappingSubFolderName365)))
              {
                FileInfo templateXMLFile = new FileInfo(file);
                string templateName = templateXMLFile.Name.Replace(templateXMLFile.Extension, "");
                collection.Add(new MappingModel()
                {
                  PathData = MetroMenuResources.Logo.Domain.ToString(),
                  SettingsName = templateName,
                  Mappingpath = templateXMLFile.FullName
                });
              }

              return collection;
            }
          }
          else if (MappingName == SharedConstants.PermissionMappingsTitle)
          {
            if (Directory.Exists(Path.Combine(ConfigFolderPath + SharedConstants.XplicaPermissionMappingSubFolderName365)))
            {
              foreach (String file in Directory.GetFiles(Path.Combine(ConfigFolderPath + SharedConstants.XplicaPermissionMappingSubFolderName365)))
              {
                FileInfo templateXMLFile = new FileInfo(file);
                string templateName = templateXMLFile.Name.Replace(templateXMLFile.Extension, "");
                collection.Add(new MappingModel()
                {
                  PathData = MetroMenuResources.Logo.PermissionNew.ToString(),
                  SettingsName = templateName,
                  Mappingpath = templateXMLFile.FullName
                });
              }

              return collection;
            }
          }
          else if (MappingName == SharedConstants.ReferenceMappingsTitle)
          {
            if (Directory.Exists(Path.Combine(ConfigFolderPath + SharedConstants.SiteListMappingsSubFolderName365)))
            {
              foreach (String file in Directory.GetFiles(Path.Combine(ConfigFolderPath + SharedConstants.SiteListMappingsSubFolderName365)))
              {
                FileInfo templateXMLFile = new FileInfo(file);
                string templateName = templateXMLFile.Name.Replace(templateXMLFile.Extension, "");
                collection.Add(new MappingModel()
                {
                  PathData = MetroMenuResources.Logo.SiteList.ToString(),
                  SettingsName = templateName,
                  Mappingpath = templateXMLFile.FullName
                });
              }

              return collection;
            }
          }
          else if (MappingName == SharedConstants.ValueMappingsTitle)
          {
            // Built with true, where the on-premise list passes false. Entries again have no
            // Mappingpath.
            DefaultReferenceMapping valueMappings = new DefaultReferenceMapping(true);
            if (valueMappings.Profiles().Count > 0)
            {
              foreach (string file in valueMappings.Profiles())
              {
                collection.Add(new MappingModel()
                {
                  PathData = MetroMenuResources.Logo.temp3.ToString(),
                  SettingsName = file,
                });
              }

              return collection;
            }
          }
        }
      }
      catch (Exception ex)
      {
        ErrorLog.ActiveErrorLogWriter.WriteToLog(SharedConstants.DockitSettings, SharedConstants.LoadO365TemplatesFailed, ex.Message);
      }

      // Reached when nothing matched or loading failed.
      return new ObservableCollection<MappingModel>();
    }

    private void SettingsNextButton_Click(object sender, RoutedEventArgs e)
    {
    }

    private void LbxMenu_SelectionChanged(object sender, System.Windows.Controls.SelectionChangedEventArgs e)
    {
      try
      {
        // Skips the reload when LoadNavigations itself restored the index after a failed save.
        if (!myChange)
        {
          this.LoadNavigations(this.TemplateType, LbxMenu.SelectedIndex);
          // Records the new index on the ItemPage. After a later failed save, LoadNavigations
          // reads it back as the selection to restore.
          this.pageInitialised.CurentIndex = LbxMenu.SelectedIndex;
        }
      }
      catch (Exception ex)
      {
        ErrorLog.ActiveErrorLogWriter.WriteToLog(SharedConstants.DockitSettings, SharedConstants.LbxMenuSelectionChangedFailed, ex.Message);
      }

      // Cleared on every event, including after an exception, so only the one event raised by the
      // restore is suppressed.
      myChange = false;
    }

    private void OKButton_Click(object sender, RoutedEventArgs e)
    {
    }

    private void CancelButton_Click(object sender, RoutedEventArgs e)
    {
    }

    private void Page_Loaded(object sender, RoutedEventArgs e)
    {
      // Runs after the constructor has cleared isLoaded, so the existing menu and ItemPage are
      // reused. Only the selection and both lists are reloaded, with selectedType choosing the
      // menu index.
      this.LoadNavigations(this.TemplateType, selectedType);
    }

    private void OptionsFrame_Navigating(object sender, System.Windows.Navigation.NavigatingCancelEventArgs e)
    {
    }
  }
}
